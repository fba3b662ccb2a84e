<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="FrmImportVoucherNo.aspx.vb" Inherits="UI.GBA2.Web.FrmImportVoucherNo" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>匯入傳票號碼</title>
</head>
<body>
    <form id="form1" runat="server" enctype="multipart/form-data">
        <asp:FileUpload ID="FileUpload1" runat="server" />
        <asp:Button ID="btn_Upload" runat="server" Text="上傳" />
        <br />
        <asp:Label ID="lbFilePath" runat="server" />
    </form>
</body>
</html>
