Imports System.Data
Imports MyWebTools
Imports ToolsFun
Imports DB.GBA2.DAT
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports InformationSecurityDefense

Partial Public Class FrmChooseActData
    Inherits System.Web.UI.Page
    ''' <summary>傳進來的預設轉正號</summary>
    ''' <remarks></remarks>
    Private strDefAcvWTranBNo As String
    ''' <summary>預設會計年度</summary>
    ''' <remarks></remarks>
    Private intDefAcmYear As Integer
    ''' <summary>
    ''' Batch date and batch number arrive on the query string and are rebuilt on every request.
    ''' Page_Load joins them into strDefAcvWTranBNo, so a date "1120105" with number "003" gives
    ''' "1120105003".
    ''' </summary>
    Private strTranBatchDate, strTranBatchNum As String
    ''' <summary>
    ''' Filled from the WorkStatus query value on every request; the page reads it nowhere else.
    ''' </summary>
    Private strWorkStatus As String = ""
    ''' <summary>
    ''' Query-supplied key for the Session entry that holds the selected-rows table. It only seeds
    ''' TBSessionID on the first request; after that the hidden field carries the key.
    ''' </summary>
    Private strDefSessionID As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '取得預設帶入值
        intDefAcmYear = Session("Default_Year")
        ' Appending "" turns a missing query value (Nothing) into an empty string, so the
        ' concatenation and comparisons below never meet Nothing.
        strTranBatchDate = Request.QueryString("TranBatchDate") & ""
        strTranBatchNum = Request.QueryString("TranBatchNum") & ""

        strDefAcvWTranBNo = strTranBatchDate & strTranBatchNum
        strWorkStatus = Request.QueryString("WorkStatus") & ""
        strDefSessionID = Request.QueryString("SessionID") & ""

        ' Dropdown contents, the session key and the grid2 binding are set up only on the first
        ' request. On postbacks the controls keep their values through view state, and the click
        ' handlers work from those values.
        If IsPostBack = False Then
            '載入會計年度
            LoadAcmYear()
            Dim objTmpDT As DataTable
            '載入預算來源機關
            objTmpDT = DB.BasicData.DAT.BasicDataDT.GetDepDT(Nothing, Nothing, Nothing, Nothing, 0, False, Nothing, Nothing)
            WebDDListFun.SetItems(DDLBgtDep, objTmpDT, "......", Nothing, False, True)
            '載入工作機關
            objTmpDT = DB.BasicData.DAT.BasicDataDT.GetDepDT(Nothing, Nothing, Nothing, Nothing, 0, False, Nothing, Nothing)
            WebDDListFun.SetItems(DDLWorkDep, objTmpDT, "......", Nothing, False, True)
            '載入帳務種類
            objTmpDT = DB.BasicData.DAT.BasicDataDT.GetAccKindDT(Nothing, Nothing, Nothing, Nothing, Nothing)
            WebDDListFun.SetItems(DDLAccKind, objTmpDT, "......", Nothing, False, True)
            '載入年度施政計畫
            LoadPlanData()
            '載入預算科項
            LoadOulData()

            ' TBSessionID is the hidden field whose value is the Session key for the right-hand
            ' (selected) table. Select, Remove, the filter and PreRender all read
            ' Session(TBSessionID.Value), so it must be set before any postback.
            TBSessionID.Value = strDefSessionID & ""
            ' No SessionID was passed, so a fresh GUID becomes the key. No table is stored under
            ' it yet, so grid2 starts empty until Select_Click creates one.
            If "" = TBSessionID.Value Then
                TBSessionID.Value = System.Guid.NewGuid.ToString
            End If


            ' Only when both query parts are empty does the batch number fall back to this fixed
            ' value; the joined string is otherwise kept as passed.
            If "" = strDefAcvWTranBNo & "" Then
                strDefAcvWTranBNo = "A001010101"
            End If

            ' Shows whatever table the caller already stored under the session key, so a page
            ' opened with an existing SessionID starts with those rows selected.
            LoadDataGrid2BySession()
        End If
    End Sub

    ''' <summary>
    ''' Binds DataGrid2 straight from the Session table and then clears every row checkbox, so
    ''' nothing in the selected list starts out ticked.
    ''' </summary>
    Private Sub LoadDataGrid2BySession()
        Dim objDT As DataTable = Nothing
        ' For strings VB treats "" as equal to Nothing, so an empty key also takes this branch and
        ' the grid binds to Nothing, showing no rows.
        If TBSessionID.Value = Nothing Then
        Else
            objDT = Session.Item(TBSessionID.Value)
        End If
        With DataGrid2
            .DataSource = objDT
            .DataBind()
        End With

        Dim objDG_Item As DataGridItem
        ' SetCtrlVal with False unticks the CBdgSelect box in each bound row. Remove_Click later
        ' acts only on boxes the user ticks.
        For Each objDG_Item In DataGrid2.Items
            MyWebTools.ObjCtrlTool.SetCtrlVal(objDG_Item, "CBdgSelect", False)
        Next
    End Sub


    Private Sub FrmChooseActData_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ' PreRender runs after the click handlers, so rebinding here makes grid2 show the Session
        ' table as Select/Remove left it. When no rows remain, the label tells the user to delete
        ' from the main page instead.
        BindGrid2()
        If DataGrid2.Items.Count = 0 Then
            Label1.Text = "目前沒有選取任何一筆資料，如要全部移除，請回到主頁面按刪除按鈕。"
        Else
            Label1.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' 載入會計年度
    ''' </summary>
    ''' <remarks>會計年度為預設年度往前、往後各一年</remarks>
    Private Sub LoadAcmYear()
        Dim intIdx As Integer
        Dim objLi As ListItem

        Me.DDLAcmYear.Items.Clear()
        ' Counts down, so the newest year comes first. For a default year 112 the list is 113,
        ' 112, 111, and FindIdx then selects 112 at index 1.
        For intIdx = intDefAcmYear + 1 To intDefAcmYear - 1 Step -1
            objLi = New ListItem()
            objLi.Value = intIdx
            objLi.Text = intIdx
            Me.DDLAcmYear.Items.Add(objLi)
        Next
        DDLAcmYear.SelectedIndex = ToolsFun.WebDDListFun.FindIdx(DDLAcmYear.Items, intDefAcmYear, False)
    End Sub

    Private Sub LoadPlanData()
        Dim strAcctDate As String
        Dim objTmpDT As DataTable

        ' The plan lookup is dated the last day of the default year after adding 1911. A default
        ' year of 112 gives "2023/12/31".
        strAcctDate = CStr(intDefAcmYear + 1911) & "/12/31"
        ' The ":" argument is the separator used in the plan values. LoadOulData and
        ' LoadDataGrid1Data split DDLPlan's value on that same character.
        objTmpDT = DB.LSBAct.DAT.BaseCodeDT.GetDepPlanDT(Nothing, intDefAcmYear, Nothing, Nothing, strAcctDate, 1, ":", False, 2, Nothing, Nothing, False, False)
        WebDDListFun.SetItems(DDLPlan, objTmpDT, "......", Nothing, False, True)
    End Sub

    ''' <summary>
    ''' 載入預算科項
    ''' </summary>
    ''' <remarks>年度抓取計畫代碼</remarks>
    Private Sub LoadOulData(Optional ByVal parOulCode As String = Nothing)
        ' Holds the numeric part before ":" in the selected plan value. It stays 0 when no plan is
        ' chosen or the value does not split into exactly two parts.
        Dim intPlanNo As Integer = 0 '計畫代碼(預算科項後面)
        Dim strSubPlanNo As String = ""
        Dim strArray() As String
        Dim objTmpDT As DataTable

        If DDLPlan.SelectedValue <> "" Then
            strArray = DDLPlan.SelectedValue.Split(":")
            ' UBound = 1 means exactly two pieces, e.g. "5:AB" gives plan number 5 and sub-plan
            ' "AB". Any other shape resets both, so the lookup runs without a sub-plan filter.
            If UBound(strArray) = 1 Then
                ' Val reads the leading digits and returns 0 for non-numeric text, which then
                ' triggers the year fallback below.
                intPlanNo = Val(strArray(0))
                strSubPlanNo = strArray(1)
            Else
                intPlanNo = 0
                strSubPlanNo = ""
            End If
        End If

        Dim strDateTxt As String = CStr(intDefAcmYear + 1911) & "/12/31"
        ' With no usable plan number, the default year is passed in its place, so the outlay query
        ' always gets a non-zero first key.
        If intPlanNo = 0 Then intPlanNo = intDefAcmYear
        ' Each Code value is built as "codeVersion:outlayCode", e.g. "112:5101". LoadDataGrid1Data
        ' later splits DDLOul's value on ":" into these two parts.
        objTmpDT = DB.LSBAct.DAT.BaseCodeDT.GetDepPlanOutlayDT( _
            " DISTINCT  LTRIM(STR(A.codCodeVer))+':'+A.oulOutlayCode as Code, A.oulOutlayCode+ '   '+ A.oulOutlayName as Name " _
            , intPlanNo, Nothing, strSubPlanNo, Nothing, strDateTxt, Nothing, ":", True, Nothing, Nothing, Nothing)
        WebDDListFun.SetItems(DDLOul, objTmpDT, "......", Nothing, False, False)

        If parOulCode <> Nothing Then
            ' Looks up the item whose value is intPlanNo joined to parOulCode with ":". With plan
            ' number 112 and code "5101" it searches for "112:5101"; FindIdx decides what happens
            ' when nothing matches.
            DDLOul.SelectedIndex = WebDDListFun.FindIdx(DDLOul.Items, IIf(intPlanNo = 0, intDefAcmYear & ":" & parOulCode, intPlanNo & ":" & parOulCode), False)
        End If
    End Sub

    ''' <summary>
    ''' 載入DataGrid1資料
    ''' </summary>
    ''' <remarks>先清空DataGrid1資料，再抓資料庫中的資料，重新形成DataGrid1</remarks>
    Private Sub LoadDataGrid1Data(ByVal parWhereTxt As String)
        ' Gathers the filter values from every search control, queries the candidate rows, and
        ' keeps the raw table in ViewState. That stored table is what Select/Remove move rows out
        ' of and back into.
        Dim intPlanNo As Integer = 0 '計畫代碼(預算科項後面)
        Dim strPlanCode, strOulCode As String
        strPlanCode = ""
        strOulCode = ""
        If DDLPlan.SelectedValue <> "" Then
            strPlanCode = DDLPlan.SelectedValue
        End If
        ' IndexOf must be > 0, so a value starting with ":" or lacking one is passed whole as the
        ' plan code. "5:AB" yields plan number 5 and plan code "AB".
        If strPlanCode.IndexOf(":") > 0 Then
            intPlanNo = strPlanCode.Split(":")(0)
            strPlanCode = strPlanCode.Split(":")(1)
        End If
        If DDLOul.SelectedValue <> "" Then
            strOulCode = DDLOul.SelectedValue
        End If
        ' The outlay value's prefix overwrites intPlanNo taken from the plan. With plan "5:AB" and
        ' outlay "112:5101", the query receives 112, "AB" and "5101".
        If strOulCode.IndexOf(":") > 0 Then
            intPlanNo = strOulCode.Split(":")(0)
            strOulCode = strOulCode.Split(":")(1)
        End If
        Dim objDT As DataTable = Nothing
        ' parWhereTxt is extra SQL text appended by the caller; BtnFilter_Click uses it to exclude
        ' rows already in the selected list.
        objDT = GBAFun.GetActDataForGBADT(DDLAcmYear.SelectedValue, Nothing, GBAFun.enumWorkStatus.wsAll, DDLAccKind.SelectedValue, DDLWorkDep.SelectedValue, DDLBgtDep.SelectedValue _
                                               , TBacmWordNum.Text, TBAcpGroupNo.Text, intPlanNo, strPlanCode, strOulCode, parWhereTxt, Nothing)

        ' Storing the table in ViewState lets later postbacks rebind and move rows without
        ' querying again. It is serialized into the page, so its size grows with the result set.
        Me.ViewState.Item("objSourDT") = objDT

        BindGrid1Data()
    End Sub

    Private Sub BindGrid1Data()
        ' The grid binds an HTML-encoded result of the ViewState table, while the table itself
        ' stays unencoded. Values read back from grid labels may therefore differ from the stored
        ' ones.
        DataGrid1.DataSource = Defense_XSS.XSSHtmlEncode_DT(Me.ViewState.Item("objSourDT"), 0)
        DataGrid1.DataBind()
    End Sub


    Private Sub DataGrid1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemDataBound
        ' Only data rows carry the checkbox; header, footer and pager items are skipped.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.SelectedItem Or e.Item.ItemType = ListItemType.Item Then
            Dim objCB As System.Web.UI.WebControls.CheckBox
            Dim strAcvWTranBNo, strSelectFlag, strAcpGroupNo, strAcvWExchNo, strAcvWExchNo1 As String
            objCB = e.Item.FindControl("CBdgSelect")
            If objCB Is Nothing = False Then
                ' Empty cells render as "&nbsp;", so each label value is stripped of it and an
                ' empty cell compares as "".
                strAcvWTranBNo = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(e.Item, "LBdgAcvWTranBNo") & "", "&nbsp;", "")
                strSelectFlag = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(e.Item, "LBdgSelectFlag") & "", "&nbsp;", "")
                '增加資料重要的執行數只有底線刪掉
                strAcpGroupNo = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(e.Item, "LBdgAcpGroupNo") & "", "&nbsp;", "")
                strAcvWExchNo = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(e.Item, "LBdgAcvWExchNo") & "", "&nbsp;", "")
                strAcvWExchNo1 = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(e.Item, "LBdgAcvWExchNo1") & "", "&nbsp;", "")

                ' A row that already has a transfer batch number is pre-ticked, and its tooltip
                ' shows the transfer ID.
                If strAcvWTranBNo <> "" Then
                    objCB.Checked = True
                    objCB.ToolTip = MyWebTools.ObjCtrlTool.GetCtrlVal(e.Item, "LBdgAcvWTranID")
                End If
                ' SelectFlag "0" overrides the pre-tick above and disables the box. Any other
                ' value, including empty, re-enables it.
                If strSelectFlag = "0" Then
                    objCB.Checked = False
                    objCB.Enabled = False
                    objCB.ToolTip = "報支尚未開傳票，轉正資料無法選取。"
                Else
                    objCB.Enabled = True
                End If
                ' Group numbers starting with "_" are blanked in the display only; the underlying
                ' table value is untouched.
                If Left(strAcpGroupNo, 1) = "_" Then
                    MyWebTools.ObjCtrlTool.SetCtrlVal(e.Item, "LBdgAcpGroupNo", "")
                End If
                ' Placed last so it wins over the enable step above: a row with either exchange
                ' number can never be selected, and SelectAll_Click skips disabled boxes.
                If strAcvWExchNo <> "" OrElse strAcvWExchNo1 <> "" Then objCB.Enabled = False

            End If

        End If

    End Sub

    Private Sub LoadDataGrid2Data(Optional ByVal parYear As Integer = 0, Optional ByVal parTranBNo As String = Nothing _
                                  , Optional ByVal parShowFlag As Boolean = False, Optional ByVal parWhereTxt As String = Nothing _
                                  , Optional ByVal parOrderTxt As String = Nothing)
        Dim objDT As DataTable
        '用轉正號來抓資料
        objDT = GBAFun.GetActDataForGBADT(0, strDefAcvWTranBNo, GBAFun.enumWorkStatus.wsTran, Nothing, Nothing, Nothing, Nothing, Nothing, 0, Nothing, Nothing, Nothing, Nothing)
        Session.Item(TBSessionID.Value) = objDT

    End Sub
    Private Sub BindGrid2()
        Dim objDT As DataTable
        objDT = Session.Item(TBSessionID.Value)

        DataGrid2.DataSource = objDT
        DataGrid2.DataBind()

    End Sub

    Private Sub DataGrid2_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid2.ItemDataBound
        ' Same cleanup as grid1, without the pre-tick and SelectFlag rules, so rows in the
        ' selected list stay removable unless they carry an exchange number.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.SelectedItem Or e.Item.ItemType = ListItemType.Item Then
            Dim objCB As System.Web.UI.WebControls.CheckBox
            Dim strAcvWTranBNo, strSelectFlag, strAcpGroupNo, strAcvWExchNo, strAcvWExchNo1 As String
            objCB = e.Item.FindControl("CBdgSelect")

            If objCB Is Nothing = False Then
                strAcvWTranBNo = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(e.Item, "LBdgAcvWTranBNo") & "", "&nbsp;", "")
                strSelectFlag = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(e.Item, "LBdgSelectFlag") & "", "&nbsp;", "")
                '增加資料重要的執行數只有底線刪掉
                strAcpGroupNo = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(e.Item, "LBdgAcpGroupNo") & "", "&nbsp;", "")
                strAcvWExchNo = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(e.Item, "LBdgAcvWExchNo") & "", "&nbsp;", "")
                strAcvWExchNo1 = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(e.Item, "LBdgAcvWExchNo1") & "", "&nbsp;", "")

                If Left(strAcpGroupNo, 1) = "_" Then
                    MyWebTools.ObjCtrlTool.SetCtrlVal(e.Item, "LBdgAcpGroupNo", "")
                End If

                ' A disabled box cannot be ticked, so Remove_Click leaves exchanged rows in place;
                ' ReMoveAll_Click does not look at the box.
                If strAcvWExchNo <> "" OrElse strAcvWExchNo1 <> "" Then objCB.Enabled = False

            End If

        End If
    End Sub

    Protected Sub BtnFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnFilter.Click
        Dim strActKeyList As String = ""
        Dim strCkActKeyTxt As String
        Dim strWhereTxt As String

        ' Builds a quoted, comma-separated list of the keys already in grid2, e.g.
        ' "'112:5:1:0:0:0:0:112:7:1:0:0','112:5:2:...'".
        For Each objDG_Item As DataGridItem In DataGrid2.Items
            ' For strings "" equals Nothing, so the comma is added only before the second and
            ' later keys.
            If strActKeyList <> Nothing Then strActKeyList = strActKeyList & ","
            strActKeyList = strActKeyList & "'" & GetGrid2ItemActKey(objDG_Item) & "'"
        Next

        strCkActKeyTxt = ""
        If String.IsNullOrEmpty(strActKeyList) = False Then
            ' The SQL expression joins the same twelve columns in the same order as
            ' GetGrid2ItemActKey. LTrim on a numeric column yields its digits without padding, and
            ' IsNull maps missing pay/sub numbers to 0, matching Val("") = 0 on the page side.
            strCkActKeyTxt = " And Not  LTrim(acmYear) + ':'+ LTrim(acmNo)  + ':'+ LTrim(acvNo) + ':'+ LTrim(acmNo1)  + ':'+ LTrim(acvNo1) + ':'+ LTrim(acmNo2)  + ':'+ LTrim(acvNo2) + ':'+ LTrim(acpPayYear) + ':'+ LTrim(acpPayNo) + ':'+ LTrim(acvSubNo) + ':'+ LTrim(IsNull(acpPayNo1,0)) + ':'+ LTrim(IsNull(acvSubNo1,0))"
            strCkActKeyTxt = strCkActKeyTxt & " In (" & strActKeyList & ")"
        End If

        strWhereTxt = strCkActKeyTxt
        ' With an empty grid2 the where text is "", so the search returns all matching rows;
        ' otherwise rows already selected are left out.
        LoadDataGrid1Data(strWhereTxt)
    End Sub


    ''' <summary>
    ''' 全部移除
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub ReMoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReMoveAll.Click
        Dim strCkActKey As String
        Dim objDsrc, objDdest As DataTable
        Dim objDg_Cb_Act As System.Web.UI.WebControls.CheckBox
        Dim objDrNew As DataRow

        ' Moves rows back from the selected (Session) table into the candidate (ViewState) table:
        ' here Session is the source and ViewState the destination.
        objDsrc = Session.Item(TBSessionID.Value)
        objDdest = Me.ViewState.Item("objSourDT")
        strCkActKey = ""
        ' Without a prior search, ViewState holds no table, so one is fetched from
        ' GetActDataForGBADT to receive the returned rows.
        If objDdest Is Nothing Then
            objDdest = DB.GBA2.DAT.GBAFun.GetActDataForGBADT(1, Nothing, GBAFun.enumWorkStatus.wsTran, Nothing, Nothing, Nothing, Nothing, Nothing, 0, Nothing, Nothing, Nothing, Nothing)
        End If
        ' Every grid2 row with a key is processed, whether or not its box is ticked or enabled.
        For Each objDg_Item As DataGridItem In DataGrid2.Items
            objDg_Cb_Act = MyWebTools.ObjCtrlTool.FindCtrl(objDg_Item, "CBdgSelect")

            strCkActKey = MyWebTools.ObjCtrlTool.GetCtrlVal(objDg_Item, "LBdgActKeys")
            ' Nothing happens when no Session table exists, so a page with no selection leaves
            ' both tables unchanged.
            If strCkActKey <> "" AndAlso objDsrc Is Nothing = False Then
                objDrNew = objDdest.NewRow()
                '傳mapping資料及一筆datarow
                GetDataRow(objDg_Item, objDrNew)
                '選定dataview的資料
                objDsrc.DefaultView.RowFilter = " actKeys='" & strCkActKey & "'"
                ' The row is added to the destination only if its key was found and deleted in the
                ' source, so each key moves at most once per click.
                If objDsrc.DefaultView.Count > 0 Then
                    ' Delete marks the row Deleted. Binding goes through the default view, which
                    ' shows only current rows, so it disappears from grid2.
                    objDsrc.DefaultView.Delete(0)
                    '增加一筆資料到來源DATAROW
                    objDdest.Rows.Add(objDrNew)
                End If

            End If
        Next
        ' The filter stays on the table's default view, so it is cleared before storing; otherwise
        ' the next bind would show only the last key.
        If objDsrc Is Nothing = False Then objDsrc.DefaultView.RowFilter = ""
        ' Writes the table back under the same key so PreRender rebinds grid2 from it.
        Session.Item(TBSessionID.Value) = objDsrc

        ' Commits the added rows as unchanged before the table goes back into ViewState.
        objDdest.AcceptChanges()
        Me.ViewState.Item("objSourDT") = objDdest

        BindGrid1Data()
    End Sub

    ''' <summary>
    ''' 移除目前的資料
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Remove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Remove.Click
        Dim strCkActKey As String
        Dim objDsrc, objDdest As DataTable
        Dim objDg_Cb_Act As System.Web.UI.WebControls.CheckBox
        Dim objDrNew As DataRow

        objDsrc = Session.Item(TBSessionID.Value)
        objDdest = Me.ViewState.Item("objSourDT")
        strCkActKey = ""
        If objDdest Is Nothing Then
            objDdest = DB.GBA2.DAT.GBAFun.GetActDataForGBADT(1, Nothing, GBAFun.enumWorkStatus.wsTran, Nothing, Nothing, Nothing, Nothing, Nothing, 0, Nothing, Nothing, Nothing, Nothing)
        End If
        For Each objDg_Item As DataGridItem In DataGrid2.Items
            objDg_Cb_Act = MyWebTools.ObjCtrlTool.FindCtrl(objDg_Item, "CBdgSelect")
            If objDg_Cb_Act Is Nothing = False Then
                ' Same move as ReMoveAll_Click, limited to ticked rows. Boxes disabled by the
                ' exchange-number rule cannot be ticked, so those rows stay.
                If objDg_Cb_Act.Checked = True Then
                    strCkActKey = MyWebTools.ObjCtrlTool.GetCtrlVal(objDg_Item, "LBdgActKeys")
                    If strCkActKey <> "" AndAlso objDsrc Is Nothing = False Then
                        objDrNew = objDdest.NewRow()
                        '傳mapping資料及一筆datarow
                        GetDataRow(objDg_Item, objDrNew)
                        '選定dataview的資料
                        objDsrc.DefaultView.RowFilter = " actKeys='" & strCkActKey & "'"
                        ' Only keys still present in the Session table are moved, so clicking
                        ' twice does not duplicate rows.
                        If objDsrc.DefaultView.Count > 0 Then
                            objDsrc.DefaultView.Delete(0)
                            '增加一筆資料到來源DATAROW
                            objDdest.Rows.Add(objDrNew)
                        End If

                    End If
                End If
            End If
        Next
        ' The Session table's filter is reset before it is stored back.
        If objDsrc Is Nothing = False Then objDsrc.DefaultView.RowFilter = ""
        Session.Item(TBSessionID.Value) = objDsrc

        objDdest.AcceptChanges()
        Me.ViewState.Item("objSourDT") = objDdest

        BindGrid1Data()

    End Sub

    ''' <summary>
    ''' 選取目前被勾選的資料
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Select_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Selected.Click
        Dim strCkActKey As String
        Dim objDsrc, objDdest As DataTable
        Dim objDg_Cb_Act As System.Web.UI.WebControls.CheckBox
        Dim objDrNew As DataRow

        ' The reverse direction: rows move from the ViewState candidates (source) into the Session
        ' selection (destination).
        objDdest = Session.Item(TBSessionID.Value)
        objDsrc = Me.ViewState.Item("objSourDT")
        strCkActKey = ""

        ' The first selection creates the Session table by querying batch number "-101010101"; the
        ' rows added below then land in that table's columns.
        If objDdest Is Nothing Then
            objDdest = DB.GBA2.DAT.GBAFun.GetActDataForGBADT(0, "-101010101", GBAFun.enumWorkStatus.wsTran, Nothing, Nothing, Nothing, Nothing, Nothing, 0, Nothing, Nothing, Nothing, Nothing)
        End If
        ' Walks grid1 and takes ticked rows only. The key label must match a row in the ViewState
        ' table for the move to happen.
        For Each objDg_Item As DataGridItem In DataGrid1.Items
            objDg_Cb_Act = MyWebTools.ObjCtrlTool.FindCtrl(objDg_Item, "CBdgSelect")
            If objDg_Cb_Act Is Nothing = False Then
                If objDg_Cb_Act.Checked = True Then
                    strCkActKey = MyWebTools.ObjCtrlTool.GetCtrlVal(objDg_Item, "LBdgActKeys")
                    If strCkActKey <> "" Then
                        objDrNew = objDdest.NewRow()
                        GetDataRow(objDg_Item, objDrNew)
                        ' The key is inserted between single quotes in the filter, so it must
                        ' match actKeys exactly as stored.
                        objDsrc.DefaultView.RowFilter = " actKeys='" & strCkActKey & "'"
                        ' Deleting from the candidates and adding to the selection together keep
                        ' each key in exactly one of the two tables.
                        If objDsrc.DefaultView.Count > 0 Then
                            objDsrc.DefaultView.Delete(0)
                            objDdest.Rows.Add(objDrNew)
                        End If

                    End If
                End If
            End If
        Next

        ' Session and ViewState are written, and grid1 rebound, only when a candidate table
        ' exists. Grid2 is refreshed in PreRender either way.
        If objDsrc Is Nothing = False Then
            objDsrc.DefaultView.RowFilter = ""
            Session.Item(TBSessionID.Value) = objDdest
            ' AcceptChanges removes the deleted rows for good, so they are not stored back into
            ' ViewState.
            objDsrc.AcceptChanges()
            Me.ViewState.Item("objSourDT") = objDsrc


            BindGrid1Data()
        End If
    End Sub
    ''' <summary>
    ''' 全部選取
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectedAll.Click
        Dim strCkActKey As String
        Dim objDsrc, objDdest As DataTable
        Dim objDg_Cb_Act As System.Web.UI.WebControls.CheckBox
        Dim objDrNew As DataRow

        ' Same move as Select_Click, but for every eligible grid1 row regardless of its tick.
        objDdest = Session.Item(TBSessionID.Value)
        objDsrc = Me.ViewState.Item("objSourDT")
        strCkActKey = ""

        If objDdest Is Nothing Then
            objDdest = DB.GBA2.DAT.GBAFun.GetActDataForGBADT(0, "-101010101", GBAFun.enumWorkStatus.wsTran, Nothing, Nothing, Nothing, Nothing, Nothing, 0, Nothing, Nothing, Nothing, Nothing)
        End If
        For Each objDg_Item As DataGridItem In DataGrid1.Items
            objDg_Cb_Act = MyWebTools.ObjCtrlTool.FindCtrl(objDg_Item, "CBdgSelect")
            strCkActKey = MyWebTools.ObjCtrlTool.GetCtrlVal(objDg_Item, "LBdgActKeys")
            ' Only enabled boxes count, so rows blocked by SelectFlag "0" or by an exchange number
            ' are never moved.
            If strCkActKey <> "" AndAlso objDg_Cb_Act.Enabled Then
                objDrNew = objDdest.NewRow()
                GetDataRow(objDg_Item, objDrNew)
                objDsrc.DefaultView.RowFilter = " actKeys='" & strCkActKey & "'"
                If objDsrc.DefaultView.Count > 0 Then
                    objDsrc.DefaultView.Delete(0)
                    objDdest.Rows.Add(objDrNew)
                End If

            End If
        Next

        ' As in Select_Click, nothing is stored unless the candidate table exists.
        If objDsrc Is Nothing = False Then
            Session.Item(TBSessionID.Value) = objDdest
            objDsrc.AcceptChanges()
            Me.ViewState.Item("objSourDT") = objDsrc

            BindGrid1Data()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds a table row from the labels of one grid row, so rows can move between grids without
    ''' a database read. Text columns keep the label text minus "&amp;nbsp;", and numeric columns go
    ''' through Val, which gives 0 for empty text.
    ''' </summary>
    Private Sub GetDataRow(ByRef parDataGridItem As DataGridItem, ByRef parRow As DataRow)

        parRow("acmYear") = MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcmYear")
        parRow("acpGroupNo") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcpGroupNo") & "", "&nbsp;", "")
        parRow("acmWordNum") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcmWordNum") & "", "&nbsp;", "")

        parRow("accKindName") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvAccKindName") & "", "&nbsp;", "")
        parRow("orgName") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvBgtSourName") & "", "&nbsp;", "")
        parRow("trnEntryNo") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgTrnEntryNo") & "", "&nbsp;", "")

        parRow("WorkPlanName") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgWorkPlanName") & "", "&nbsp;", "")
        parRow("SubPlanName") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgSubPlanName") & "", "&nbsp;", "")

        parRow("oulOutlayName") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgOulName") & "", "&nbsp;", "")
        ' Thousands separators are removed before Val, which stops at a comma: "1,234" becomes
        ' 1234 rather than 1.
        parRow("acvMoney") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvMoney") & "", ",", ""))
        parRow("acvMemo") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvMemo") & "", "&nbsp;", "")

        '調整一期資料欄位
        parRow("acmNo") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcmNo") & "", "&nbsp;", ""))
        ' Val maps an empty or "&nbsp;" cell to 0, the same value the filter's IsNull and
        ' GetGrid2ItemActKey use for missing numbers.
        parRow("acmNo1") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcmNo1") & "", "&nbsp;", ""))
        parRow("acmNo2") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcmNo2") & "", "&nbsp;", ""))

        parRow("acvNo") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvNo") & "", "&nbsp;", ""))
        parRow("acvNo1") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvNo1") & "", "&nbsp;", ""))
        parRow("acvNo2") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvNo2") & "", "&nbsp;", ""))
        '單筆支出內容
        parRow("acpPayYear") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcpPayYear") & "", "&nbsp;", ""))
        parRow("acpPayNo") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcpPayNo") & "", "&nbsp;", ""))
        parRow("acvSubNo") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvSubNo") & "", "&nbsp;", ""))
        parRow("acpPayNo1") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcpPayNo1") & "", "&nbsp;", ""))
        parRow("acvSubNo1") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvSubNo1") & "", "&nbsp;", ""))

        '資料來源
        parRow("acvOutlayCode") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvOutlayCode") & "", "&nbsp;", "")
        parRow("acvPlanCode") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvPlanCode") & "", "&nbsp;", "")
        parRow("acvOutlayYear") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvOutlayYear") & "", "&nbsp;", ""))

        parRow("acvWTranID") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvWTranID") & "", "&nbsp;", "")
        parRow("acvWTranBNo") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvWTranBNo") & "", "&nbsp;", "")

        ' SelectFlag is set twice; the later numeric assignment is the value that stays.
        parRow("SelectFlag") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgSelectFlag") & "", "&nbsp;", "")

        parRow("acvWExchNo") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvWExchNo") & "", "&nbsp;", "")
        parRow("acvWExchNo1") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvWExchNo1") & "", "&nbsp;", "")

        ' actKeys is what the RowFilter in the click handlers matches, so it must carry over
        ' unchanged for later moves of the same row.
        parRow("actKeys") = Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgActKeys") & "", "&nbsp;", "")
        parRow("SelectFlag") = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgSelectFlag") & "", "&nbsp;", ""))

    End Sub

    ''' <summary>
    ''' Rebuilds a row's key from its displayed labels in the same twelve-part order as the SQL key
    ''' in BtnFilter_Click.
    ''' </summary>
    Private Function GetGrid2ItemActKey(ByRef parDataGridItem As DataGridItem) As String
        Dim strTxt As String

        strTxt = Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcmYear") & "", "&nbsp;", "")) & ":" _
                & Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcmNo") & "", "&nbsp;", "")) & ":" _
                & Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvNo") & "", "&nbsp;", "")) & ":" _
                & Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcmNo1") & "", "&nbsp;", "")) & ":" _
                & Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvNo1") & "", "&nbsp;", "")) & ":" _
                & Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcmNo2") & "", "&nbsp;", "")) & ":" _
                & Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvNo2") & "", "&nbsp;", "")) & ":" _
                & Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcpPayYear") & "", "&nbsp;", "")) & ":" _
                & Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcpPayNo") & "", "&nbsp;", "")) & ":" _
                & Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvSubNo") & "", "&nbsp;", "")) & ":" _
                & Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcpPayNo1") & "", "&nbsp;", "")) & ":" _
                & Val(Replace(MyWebTools.ObjCtrlTool.GetCtrlVal(parDataGridItem, "LBdgAcvSubNo1") & "", "&nbsp;", ""))

        Return strTxt
    End Function
End Class
