<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="FrmSearch.aspx.vb" Inherits="UI.GBA2.Web.FrmSearch" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>查詢</title>
</head>
<body>
    <form id="form1" runat="server">
        字號：<asp:TextBox ID="TBAcmWordNum" runat="server" />
        <input id="BtnOK" runat="server" type="button" value="確定"
            onclick="window.returnValue = document.getElementById('TBAcmWordNum').value; window.close();" />
    </form>
</body>
</html>
