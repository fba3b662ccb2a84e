''' <summary>
''' Drives the payment-choosing dialog through WebFormClient against the running site and its
''' database. Each test seeds its own word-numbered payment rows, opens the dialog, posts BtnFilter,
''' and moves rows between DataGrid1 (candidates) and DataGrid2 (chosen) with the Selected,
''' SelectedAll, Remove and ReMoveAll buttons. Assertions read the grids by acpPayNo and inspect
''' each row's checkbox markup for checked, disabled and tooltip text. The chosen list comes back
''' when the dialog is reopened with the same TBSessionID in the same cookie session, but comes back
''' empty when the page is posted from a client with another session.
''' </summary>
Public Class FrmChooseActDataTests
    ''' <summary>
    ''' The query values are left empty so the dialog opens with no batch or work status, and tests
    ''' append a SessionID to reopen an earlier choice.
    ''' </summary>
    Private Const Dialog As String = "FrmChooseActData.aspx?TranBatchDate=&TranBatchNum=&WorkStatus=&SessionID="

    ''' <summary>Filter fields for the tests' code rows and one word number</summary>
    Private Shared Function Filter(ByVal parWordNum As String) As Dictionary(Of String, String)
        ' These values match the code rows Exec seeds. Plan and outlay use the version:code form,
        ' for example 113:TP1.
        Return New Dictionary(Of String, String) From {{"DDLAcmYear", Year.ToString}, {"DDLAccKind", "TK"}, {"DDLWorkDep", "TD1"}, {"DDLBgtDep", "TD1"},
            {"TBacmWordNum", parWordNum}, {"DDLPlan", Year & ":TP1"}, {"DDLOul", Year & ":TO1"}}
    End Function

    <Fact>
    Public Sub Open_FillsTheListsAndSaysNothingIsChosen()
        ' Empty SQL makes Exec seed only the code rows, so the dropdowns have entries to show.
        Exec("")
        Dim objPage As WebFormClient = New WebFormClient().Open(Dialog)
        ' The year list runs newest first, from next year down to last year.
        Assert.Equal({(Year + 1).ToString, Year.ToString, (Year - 1).ToString}, objPage.Options("DDLAcmYear"))
        Assert.Contains("selected=""selected"" value=""" & Year & """", objPage.Html)
        Assert.Contains("TD1", objPage.Options("DDLWorkDep"))
        Assert.Contains("TD1", objPage.Options("DDLBgtDep"))
        Assert.Contains("TK", objPage.Options("DDLAccKind"))
        Assert.Contains(Year & ":TP1", objPage.Options("DDLPlan"))
        Assert.Contains(Year & ":TO1", objPage.Options("DDLOul"))
        Assert.Empty(objPage.Rows("DataGrid2"))
        Assert.Contains("目前沒有選取任何一筆資料", objPage.Html)
        ' TBSessionID is hidden and holds a 36-character hex-and-hyphen value.
        Assert.Matches("name=""TBSessionID"" id=""TBSessionID"" type=""hidden"" value=""[0-9a-f-]{36}""", objPage.Html)
    End Sub

    <Fact>
    Public Sub Filter_ListsTheMatchingRowsWithTheirBoxesAndLeavesOutTheChosen()
        ' Row 1 has acmNo 0, and row 3 already belongs to transfer batch TB-F with ID F3, which
        ' later appears as its tooltip.
        AddPayRows("TW-F", "(1, 0, '_G1', NULL, NULL)", "(2, 7, 'G2', NULL, NULL)", "(3, 7, 'G3', 'TB-F', 'F3')")
        ' Two actPayVisa1 rows are added. Row 4 carries acvWExchNo1 X1, while row 5 has account
        ' kind ZZ and so falls outside the TK filter.
        Exec("INSERT INTO actPayVisa1 (acpPayNo, acmNo, acmYear, acmWordNum, accKind, workDep, bgtDep, acvOutlayYear, acvPlanCode, acvOutlayCode, acpPayNo1, acvWExchNo1)" _
             & " VALUES (4, 7, @y, @w, 'TK', 'TD1', 'TD1', @y, 'TP1', 'TO1', 1, 'X1'), (5, 7, @y, @w, 'ZZ', 'TD1', 'TD1', @y, 'TP1', 'TO1', 1, NULL)", "TW-F")
        Dim objPage As WebFormClient = New WebFormClient().Open(Dialog).Click("BtnFilter", Filter("TW-F"))
        Dim objRows = objPage.Rows("DataGrid1").ToDictionary(Function(r) r("AcpPayNo"))
        Assert.Equal({"1", "2", "3", "4"}, objPage.PayNos("DataGrid1"))
        ' This is the key of an actPayVisa1 row: the year, acmNo 7, acpPayNo 4, acpPayNo1 1, and 0
        ' for every other key column.
        Assert.Equal(Year & ":7:0:0:0:0:0:0:4:0:1:0", objRows("4")("ActKeys"))
        Assert.Contains("disabled", objRows("1")("CBdgSelect"))
        Assert.Contains("title=""報支尚未開傳票，轉正資料無法選取。""", objRows("1")("CBdgSelect"))
        Assert.Equal("", objRows("1")("AcpGroupNo"))
        Assert.DoesNotMatch("checked|disabled", objRows("2")("CBdgSelect"))
        Assert.Contains("checked", objRows("3")("CBdgSelect"))
        Assert.Contains("title=""F3""", objRows("3")("CBdgSelect"))
        Assert.DoesNotContain("disabled", objRows("3")("CBdgSelect"))
        Assert.Contains("disabled", objRows("4")("CBdgSelect"))
        ' The seeded 1234.5 is shown with a thousands separator.
        Assert.Equal("1,234.5", objRows("2")("AcvMoney"))

        ' Once row 3 is chosen, filtering again leaves it out of the candidates.
        objPage.Click("Selected", objPage.Checked("DataGrid1", "3")).Click("BtnFilter", Filter("TW-F"))
        Assert.Equal({"1", "2", "4"}, objPage.PayNos("DataGrid1"))
        Assert.Equal({"3"}, objPage.PayNos("DataGrid2"))
    End Sub

    <Fact>
    Public Sub SelectedAndSelectedAll_MoveRowsIntoTheChosenList()
        AddPayRows("TW-S", "(1, 7, 'G1', NULL, NULL)", "(2, 7, 'G2', NULL, NULL)", "(3, 7, 'G3', NULL, NULL)", "(4, 0, 'G4', NULL, NULL)")
        Dim objPage As WebFormClient = New WebFormClient().Open(Dialog).Click("BtnFilter", Filter("TW-S"))
        objPage.Click("Selected", objPage.Checked("DataGrid1", "2"))
        Assert.Equal({"1", "3", "4"}, objPage.PayNos("DataGrid1"))
        Assert.Equal({"2"}, objPage.PayNos("DataGrid2"))
        Assert.DoesNotContain("目前沒有選取任何一筆資料", objPage.Html)

        '全部選取不移動無法選取的資料
        objPage.Click("SelectedAll")
        ' Row 4 has acmNo 0, so its box is disabled and SelectedAll leaves it behind.
        Assert.Equal({"4"}, objPage.PayNos("DataGrid1"))
        Assert.Equal({"1", "2", "3"}, objPage.PayNos("DataGrid2"))

        '主頁面以同一 SessionID 再開啟時，已選取的資料仍在
        Dim strSessionID As String = WebFormClient.Attr(Text.RegularExpressions.Regex.Match(objPage.Html, "<input name=""TBSessionID""[^>]*>").Value, "value")
        ' The same client reopens the dialog with the SessionID appended to the URL, and the
        ' earlier choice reloads.
        objPage.Open(Dialog & strSessionID)
        Assert.Equal({"1", "2", "3"}, objPage.PayNos("DataGrid2"))
    End Sub

    <Fact>
    Public Sub RemoveAndReMoveAll_MoveRowsBack()
        AddPayRows("TW-R", "(1, 7, 'G1', NULL, NULL)", "(2, 7, 'G2', NULL, NULL)", "(3, 7, 'G3', NULL, NULL)")
        '尚未選取任何資料時移除
        Dim objPage As WebFormClient = New WebFormClient().Open(Dialog).Click("Remove")
        Assert.Contains("目前沒有選取任何一筆資料", objPage.Html)

        objPage.Click("BtnFilter", Filter("TW-R")).Click("SelectedAll")
        objPage.Click("Remove", objPage.Checked("DataGrid2", "1", "3"))
        Assert.Equal({"1", "3"}, objPage.PayNos("DataGrid1"))
        Assert.Equal({"2"}, objPage.PayNos("DataGrid2"))

        '工作階段已失效時移除
        Dim objLost As WebFormClient = New WebFormClient().Open(Dialog)
        ' Html is swapped in so the post carries the old page's fields, including its TBSessionID.
        objLost.Html = objPage.Html
        Assert.Empty(objLost.Click("Remove", objLost.Checked("DataGrid2", "2")).Rows("DataGrid2"))
        objLost.Html = objPage.Html
        Assert.Empty(objLost.Click("ReMoveAll").Rows("DataGrid2"))

        objPage.Click("ReMoveAll")
        Assert.Equal({"1", "2", "3"}, objPage.PayNos("DataGrid1"))
        Assert.Empty(objPage.Rows("DataGrid2"))
        Assert.Contains("目前沒有選取任何一筆資料", objPage.Html)
    End Sub
End Class
