Option Strict On
Option Explicit On


Partial Public Class FrmChooseActData

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''DDLAcmYear 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents DDLAcmYear As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDLWorkDep 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents DDLWorkDep As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDLBgtDep 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents DDLBgtDep As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TBacmWordNum 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents TBacmWordNum As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TBAcpGroupNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents TBAcpGroupNo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DDLAccKind 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents DDLAccKind As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDLPlan 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents DDLPlan As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDLOul 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents DDLOul As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''BtnFilter 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents BtnFilter As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''savescrollpos 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents savescrollpos As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''DataGrid1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''ReMoveAll 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents ReMoveAll As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Remove 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Remove As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Selected 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Selected As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SelectedAll 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents SelectedAll As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''TBSessionID 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents TBSessionID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''btnOK 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents btnOK As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Label1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DataGrid2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents DataGrid2 As Global.System.Web.UI.WebControls.DataGrid
End Class
