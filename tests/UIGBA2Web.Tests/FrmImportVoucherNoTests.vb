''' <summary>
''' Uploads a tab-separated voucher file whose name contains batch TBI01, then checks the alert
''' counts, the saved path shown, the refusal of a non-.txt name, and the result in the choosing
''' dialog. The third field of each line is matched against acvWTranID or acvWTranID1 within that
''' batch, and the fourth field is the voucher number. Rows that receive a voucher become
''' unselectable in the dialog.
''' </summary>
Public Class FrmImportVoucherNoTests
    <Fact>
    Public Sub Upload_SetsTheVoucherNumbersOfTheBatchAndTellsTheCounts()
        ' Row 4 shares ID I1 with row 1 but belongs to batch TBI02, so this upload must leave it
        ' unchanged.
        AddPayRows("TW-I", "(1, 7, 'G1', 'TBI01', 'I1')", "(3, 7, 'G3', 'TBI01', 'I4')", "(4, 7, 'G4', 'TBI02', 'I1')")
        Exec("INSERT INTO actPayVisa1 (acpPayNo, acmNo, acmYear, acmWordNum, accKind, workDep, bgtDep, acvOutlayYear, acvPlanCode, acvOutlayCode, acpPayNo1, acvWTranBNo, acvWTranID, acvWTranID1)" _
             & " VALUES (2, 7, @y, @w, 'TK', 'TD1', 'TD1', @y, 'TP1', 'TO1', 1, 'TBI01', 'I2', 'I3')", "TW-I")
        ' The I2 line with voucher 0 and the two-field line are counted neither as successes nor
        ' as failures.
        Dim strFile As String = "h" & vbTab & "h" & vbTab & "I1" & vbTab & "V1" & vbCrLf _
            & "h" & vbTab & "h" & vbTab & "I3" & vbTab & "V3" & vbCrLf _
            & "h" & vbTab & "h" & vbTab & "I2" & vbTab & "0" & vbCrLf _
            & "h" & vbTab & "I2" & vbCrLf _
            & "h" & vbTab & "h" & vbTab & "I4" & vbTab & "V4-LONGER-THAN-ITS-COLUMN" & vbCrLf
        Dim objPage As WebFormClient = New WebFormClient().Open("FrmImportVoucherNo.aspx").Click("btn_Upload", Nothing, "ABTBI01.txt", strFile)
        ' There are two successes, I1 to V1 and I3 to V3 on the second ID. I4's voucher is too
        ' long to store and is reported by its value.
        Assert.Contains("alert(""共有2個傳票號碼更新成功。\r\n共有1個傳票號碼(V4-LONGER-THAN-ITS-COLUMN)沒有更新成功。"")", objPage.Html)
        Assert.Contains("/src/Import/ABTBI01.txt</span>", objPage.Html)

        '只收文字檔
        objPage.Open("FrmImportVoucherNo.aspx").Click("btn_Upload", Nothing, "ABTBI01.aspx", strFile)
        Assert.Contains("alert(""只能匯入文字檔(.txt)。"")", objPage.Html)
        Assert.Contains("<span id=""lbFilePath""></span>", objPage.Html)

        objPage.Open("FrmChooseActData.aspx").Click("BtnFilter", New Dictionary(Of String, String) From {{"TBacmWordNum", "TW-I"}})
        Dim objRows = objPage.Rows("DataGrid1").ToDictionary(Function(r) r("AcpPayNo"))
        Assert.Equal("V1", objRows("1")("AcvWExchNo"))
        Assert.Equal("V3", objRows("2")("AcvWExchNo1"))
        Assert.Contains("disabled", objRows("1")("CBdgSelect"))
        Assert.Contains("disabled", objRows("2")("CBdgSelect"))
        Assert.DoesNotContain("disabled", objRows("3")("CBdgSelect"))
        Assert.DoesNotContain("disabled", objRows("4")("CBdgSelect"))
    End Sub
End Class
