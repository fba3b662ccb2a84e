Option Strict On
Option Explicit On


Partial Public Class FrmImportVoucherNo

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際的欄位宣告從設計檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''FileUpload1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際的欄位宣告從設計檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents FileUpload1 As Global.System.Web.UI.WebControls.FileUpload

    '''<summary>
    '''btn_Upload 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際的欄位宣告從設計檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents btn_Upload As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lbFilePath 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告的位置，請將實際的欄位宣告從設計檔案移到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents lbFilePath As Global.System.Web.UI.WebControls.Label
End Class
