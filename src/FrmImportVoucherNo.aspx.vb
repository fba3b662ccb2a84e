Imports System.Data
Imports System.Data.SqlClient

Imports System.IO
Imports ToolsFun

Imports System.Configuration

Partial Public Class FrmImportVoucherNo
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Does nothing on load, because all of the page's work happens in the upload click handler.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Saves the uploaded tab-separated text file on the server, then writes each row's voucher
    ''' number into the payment tables through UpdateVoucherNo. Finally it shows one message with
    ''' the success and failure counts.
    ''' </summary>
    Protected Sub btn_Upload_Click(sender As Object, e As System.EventArgs) Handles btn_Upload.Click
        Dim strFName As String
        Dim strNFN As String

        ' An empty setting means the folder of the current page; otherwise the setting is mapped
        ' as a virtual path under the site.
        Dim ImportPath As String = ConfigurationManager.AppSettings("GBAImportPath") & ""
        If (ImportPath & "") = "" Then
            '若沒設定ImportPath資料夾,則在目前資料夾建立
            ImportPath = Server.MapPath(".")
        Else
            ImportPath = Server.MapPath(ImportPath)
        End If

        ' SaveAs needs the target folder to exist, so it is created on the first upload.
        If Not Directory.Exists(ImportPath) Then
            Directory.CreateDirectory(ImportPath)
        End If

        Dim srr As StreamReader
        If FileUpload1.HasFile Then
            strFName = FileUpload1.FileName '檔案名
            '只收文字檔，免得上傳的網頁在站台資料夾內被執行
            If Not Path.GetExtension(strFName).Equals(".txt", StringComparison.OrdinalIgnoreCase) Then
                WebMsgFun.Show("只能匯入文字檔(.txt)。")
                Exit Sub
            End If
            ' The client's own file name is kept, so a later upload with the same name replaces
            ' this file.
            strNFN = Path.Combine(ImportPath, strFName)

            ' Removes any earlier copy so the new upload fully replaces it.
            If System.IO.File.Exists(strNFN) Then
                System.IO.File.Delete(strNFN)
            End If
            lbFilePath.Text = strNFN

            FileUpload1.PostedFile.SaveAs(strNFN)

            '取檔案名
            Dim strFNameParts() As String = Microsoft.VisualBasic.Right(strFName, Len(strFName) - 2).Split(".")
            ' The batch number is the file name without its first two characters, cut at the first
            ' dot: "AB12345.txt" becomes "12345.txt", then "12345".
            Dim strAcvWTranBNo As String = strFNameParts(0)

            Dim s As String = ""

            Try
                srr = New StreamReader(strNFN)
                s = srr.ReadToEnd()

                ' Splitting on CR leaves the LF of a CRLF at the start of the next piece. VB Trim
                ' removes only spaces, so the LF stays in column 0, which is never used.
                Dim datArray() As String = s.Split(New Char() {ControlChars.Cr})
                Dim datArray2() As String

                Dim iCntErr As Integer = 0, iCntOk As Integer = 0
                Dim mErrMsg As String = ""
                For i As Integer = 0 To UBound(datArray)
                    ' The LF is removed only for this blank-line test, so a piece holding just an
                    ' LF is skipped.
                    If Trim(datArray(i)).Replace(vbLf, "") <> "" Then
                        datArray2 = Trim(datArray(i)).Split(vbTab)

                        '->排除最後一筆
                        If UBound(datArray2) >= 3 Then
                            If Trim(datArray2(3)) <> "" AndAlso Trim(datArray2(3)) <> "0" Then
                                ' Each row has its own error handling, so one failed update is
                                ' counted and its voucher number recorded while the rest of the
                                ' file is still imported.
                                Try
                                    UpdateVoucherNo(strAcvWTranBNo, datArray2(2), datArray2(3))
                                    iCntOk += 1
                                Catch ex As Exception
                                    iCntErr += 1
                                    If mErrMsg <> "" Then mErrMsg &= ", "
                                    mErrMsg &= datArray2(3)
                                End Try
                            End If
                        End If
                        '<-

                    End If
                Next
                ' For example, 3 successes and 2 failures (V1, V2) give two lines: "共有3個傳票號碼更新成功。"
                ' then "共有2個傳票號碼(V1, V2)沒有更新成功。". If nothing was counted, no message is shown.
                Dim mAlert As String = ""
                If iCntOk > 0 Then
                    mAlert &= "共有" & iCntOk & "個傳票號碼更新成功。"
                End If
                If iCntErr > 0 Then
                    If mAlert <> "" Then mAlert &= vbCrLf
                    mAlert &= "共有" & iCntErr & "個傳票號碼(" & mErrMsg & ")沒有更新成功。"
                End If
                If mAlert <> "" Then
                    WebMsgFun.Show(mAlert)
                End If
            Catch ex As Exception
                Throw ex
            Finally
                ' srr is still Nothing if opening the file failed, so it is checked before
                ' closing.
                If srr IsNot Nothing Then
                    srr.Close()
                End If
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Sends three updates in one batch, and each one sets a voucher number only where the stored
    ''' one is NULL or empty. Importing the same file again leaves the existing numbers unchanged.
    ''' </summary>
    Private Sub UpdateVoucherNo(ByVal parAcvWTranBNo As String, ByVal parAcvWTranID As String, ByVal parAcvWExchNo As String, Optional ByRef parSqlCn As SqlConnection = Nothing, Optional ByRef parSqlTrans As SqlTransaction = Nothing)
        Dim SQLParmList As New DbClass.ParameterCollection
        SQLParmList.Add(New SqlParameter() With {.ParameterName = "@parAcvWTranBNo", .Size = 0, .SqlDbType = SqlDbType.VarChar, .Value = parAcvWTranBNo})
        SQLParmList.Add(New SqlParameter() With {.ParameterName = "@parAcvWTranID", .Size = 0, .SqlDbType = SqlDbType.VarChar, .Value = parAcvWTranID})
        SQLParmList.Add(New SqlParameter() With {.ParameterName = "@parAcvWExchNo", .Size = 0, .SqlDbType = SqlDbType.VarChar, .Value = parAcvWExchNo})

        Dim SqlStr As String = ""

        SqlStr &= " Update actPayVisa " & vbCrLf _
                & "       Set acvWExchNo=@parAcvWExchNo " & vbCrLf _
                & "   Where acvWTranBNo=@parAcvWTranBNo " & vbCrLf _
                & "       And acvWTranID=@parAcvWTranID " & vbCrLf _
                & "       And IsNull(acvWExchNo,'') ='' " & vbCrLf
        SqlStr &= "; Update actPayVisa1 " & vbCrLf _
                & "       Set acvWExchNo=@parAcvWExchNo " & vbCrLf _
                & "   Where acvWTranBNo=@parAcvWTranBNo " & vbCrLf _
                & "       And acvWTranID=@parAcvWTranID " & vbCrLf _
                & "       And IsNull(acvWExchNo,'') ='' " & vbCrLf
        ' This update covers the second ID and voucher-number column pair of actPayVisa1.
        SqlStr &= "; Update actPayVisa1 " & vbCrLf _
                & "       Set acvWExchNo1=@parAcvWExchNo " & vbCrLf _
                & "   Where acvWTranBNo=@parAcvWTranBNo " & vbCrLf _
                & "       And acvWTranID1=@parAcvWTranID " & vbCrLf _
                & "       And IsNull(acvWExchNo1,'') ='' " & vbCrLf
        MsDbFun.GetDbExec(SqlStr, SQLParmList, parSqlCn, parSqlTrans, -1)

    End Sub

    ''' <summary>
    ''' Reads the whole file into one string and passes any error on to the caller.
    ''' </summary>
    Function GetFileContents(ByVal FullPath As String) As String
        '讀資料
        Try
            Dim strContents As String
            Dim objReader As New StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the write succeeds; otherwise returns False and puts the exception message
    ''' in ErrInfo.
    ''' </summary>
    Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As Boolean
        Dim bAns As Boolean = False
        Try
            Dim objReader As New StreamWriter(FullPath)
            objReader.Write(strData)
            objReader.Close()
            bAns = True
        Catch ex As Exception
            ErrInfo = ex.Message
        End Try
        Return bAns
    End Function

End Class
