Imports System.Configuration
Imports System.Data.Common
Imports System.Data.SqlClient

Namespace Global.ToolsFun

    ''' <summary>下拉選單共用函式</summary>
    Public Class WebDDListFun
        ''' <summary>由代碼表(Code, Name 欄)填入下拉選單，第一項為 parFirstTxt，值為空白</summary>
        Public Shared Sub SetItems(ByVal parDDL As DropDownList, ByVal parDT As DataTable, ByVal parFirstTxt As String _
                                   , ByVal parSelValue As String, ByVal parAppend As Boolean, ByVal parShowCode As Boolean)
            ' When appending, new items follow the existing ones, so two calls with a first text
            ' add two blank-valued items.
            If parAppend = False Then parDDL.Items.Clear()
            ' A String compared with Nothing equals the empty string, so an empty parFirstTxt adds
            ' no leading item.
            If parFirstTxt <> Nothing Then parDDL.Items.Add(New ListItem(parFirstTxt, ""))
            For Each objDr As DataRow In parDT.Rows
                ' With parShowCode the text reads like "TD1 Test dep". The value is always Code,
                ' and & "" turns DBNull into empty text.
                parDDL.Items.Add(New ListItem(IIf(parShowCode, objDr("Code") & " " & objDr("Name"), objDr("Name") & ""), objDr("Code") & ""))
            Next
            ' When no item's value matches, SelectedIndex is set to -1, which clears the
            ' selection.
            If parSelValue <> Nothing Then parDDL.SelectedIndex = FindIdx(parDDL.Items, parSelValue, False)
        End Sub

        ''' <summary>值(或 parByText 時為文字)相符之項目索引，找不到為 -1</summary>
        Public Shared Function FindIdx(ByVal parItems As ListItemCollection, ByVal parValue As String, ByVal parByText As Boolean) As Integer
            For intIdx As Integer = 0 To parItems.Count - 1
                ' The first match wins when values repeat.
                If IIf(parByText, parItems(intIdx).Text, parItems(intIdx).Value) = parValue Then Return intIdx
            Next
            Return -1
        End Function
    End Class

    ''' <summary>訊息函式</summary>
    Public Class WebMsgFun
        ''' <summary>在目前頁面以 alert 顯示訊息</summary>
        Public Shared Sub Show(ByVal parMsg As String)
            ' The current handler must be a Page.
            Dim objPage As Page = HttpContext.Current.Handler
            ' The type and the fixed key WebMsg identify the script, so a second Show in the same
            ' request is dropped as a duplicate. JavaScriptStringEncode with True quotes and
            ' escapes the message, so line breaks arrive as \r\n.
            objPage.ClientScript.RegisterStartupScript(GetType(WebMsgFun), "WebMsg", "alert(" & HttpUtility.JavaScriptStringEncode(parMsg, True) & ");", True)
        End Sub
    End Class

    ''' <summary>資料庫存取，連線字串與提供者(providerName)取自 Web.config</summary>
    Public Class MsDbFun
        Private Shared ReadOnly Property ConnSetting As ConnectionStringSettings
            Get
                ' The settings are read on every access from the connection string named GBA2.
                Return ConfigurationManager.ConnectionStrings("GBA2")
            End Get
        End Property

        Private Shared ReadOnly Property Factory As DbProviderFactory
            Get
                ' providerName picks the ADO.NET provider that creates the connections, commands
                ' and adapters. The factory is looked up again on each use.
                Return DbProviderFactories.GetFactory(ConnSetting.ProviderName)
            End Get
        End Property

        Private Shared Function NewCommand(ByVal parSql As String, ByVal parParmList As DbClass.ParameterCollection _
                                           , ByVal parCn As DbConnection, ByVal parTrans As DbTransaction) As DbCommand
            ' Without a caller's connection, a new unopened one is made from the config; GetDbDT
            ' disposes the one it gets.
            If parCn Is Nothing Then
                parCn = Factory.CreateConnection()
                parCn.ConnectionString = ConnSetting.ConnectionString
            End If
            Dim objCmd As DbCommand = parCn.CreateCommand()
            objCmd.CommandText = parSql
            objCmd.Transaction = parTrans
            If parParmList IsNot Nothing Then
                For Each objParm As DbParameter In parParmList
                    ' Parameters are rebuilt through the command's own provider, so only the name
                    ' and value of each listed parameter carry over, not its type, size or
                    ' direction.
                    Dim objNew As DbParameter = objCmd.CreateParameter()
                    objNew.ParameterName = objParm.ParameterName
                    ' Nothing becomes DBNull, which is how a provider receives SQL NULL.
                    objNew.Value = If(objParm.Value, DBNull.Value)
                    objCmd.Parameters.Add(objNew)
                Next
            End If
            Return objCmd
        End Function

        ''' <summary>執行 SQL，傳回影響筆數；未給連線時另開一條</summary>
        Public Shared Function GetDbExec(ByVal parSql As String, ByVal parParmList As DbClass.ParameterCollection _
                                         , Optional ByVal parCn As DbConnection = Nothing, Optional ByVal parTrans As DbTransaction = Nothing _
                                         , Optional ByVal parTimeOut As Integer = -1) As Integer
            Dim objCmd As DbCommand = NewCommand(parSql, parParmList, parCn, parTrans)
            ' The default of -1 keeps the provider's timeout, while 0 and above are passed
            ' through.
            If parTimeOut >= 0 Then objCmd.CommandTimeout = parTimeOut
            ' A connection the caller already opened, for example one holding parTrans, stays
            ' open. Only a connection opened here is closed, and the Finally closes it even when
            ' the statement throws.
            Dim blnOpen As Boolean = objCmd.Connection.State <> ConnectionState.Open
            If blnOpen Then objCmd.Connection.Open()
            Try
                Return objCmd.ExecuteNonQuery()
            Finally
                If blnOpen Then objCmd.Connection.Close()
            End Try
        End Function

        ''' <summary>查詢 SQL，傳回 DataTable</summary>
        Public Shared Function GetDbDT(ByVal parSql As String, ByVal parParmList As DbClass.ParameterCollection) As DataTable
            Dim objDT As New DataTable
            Using objDA As DbDataAdapter = Factory.CreateDataAdapter()
                objDA.SelectCommand = NewCommand(parSql, parParmList, Nothing, Nothing)
                ' Fill opens and closes the still-closed connection itself.
                objDA.Fill(objDT)
                objDA.SelectCommand.Connection.Dispose()
            End Using
            Return objDT
        End Function

        ''' <summary>parValue 有值(非 Nothing、空白或 0)時，加入「And 欄位=參數」條件</summary>
        Public Shared Sub AddWhere(ByRef parWhereTxt As String, ByVal parParmList As DbClass.ParameterCollection _
                                   , ByVal parColumn As String, ByVal parValue As Object)
            ' Nothing, empty text and any value whose text is "0" count as no filter, so a real
            ' value of 0 can never be filtered on here.
            If parValue Is Nothing OrElse parValue.ToString = "" OrElse parValue.ToString = "0" Then Exit Sub
            ' The name comes from the list count. With two parameters already present, filtering
            ' bgtDep on "TD1" appends " And bgtDep=@p2".
            Dim strName As String = "@p" & parParmList.Count
            ' parColumn goes into the SQL text as written.
            parWhereTxt &= " And " & parColumn & "=" & strName
            ' NewCommand later copies only this parameter's name and value into the configured
            ' provider's command.
            parParmList.Add(New SqlParameter(strName, parValue))
        End Sub
    End Class

End Namespace
