<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="FrmChooseActData.aspx.vb" Inherits="UI.GBA2.Web.FrmChooseActData" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>選取支付資料</title>
</head>
<body>
    <form id="form1" runat="server">
        會計年度 <asp:DropDownList ID="DDLAcmYear" runat="server" />
        工作機關 <asp:DropDownList ID="DDLWorkDep" runat="server" />
        預算來源機關 <asp:DropDownList ID="DDLBgtDep" runat="server" />
        字號 <asp:TextBox ID="TBacmWordNum" runat="server" Columns="10" />
        組號 <asp:TextBox ID="TBAcpGroupNo" runat="server" Columns="10" />
        <br />
        帳務種類 <asp:DropDownList ID="DDLAccKind" runat="server" />
        計畫 <asp:DropDownList ID="DDLPlan" runat="server" />
        預算科項 <asp:DropDownList ID="DDLOul" runat="server" />
        <asp:Button ID="BtnFilter" runat="server" Text="查詢" />
        <input type="hidden" id="savescrollpos" runat="server" />
        <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="False" CellPadding="3">
            <HeaderStyle BackColor="#DDEEFF" />
            <Columns>
                <asp:TemplateColumn HeaderText="選取"><ItemTemplate>
                    <asp:CheckBox ID="CBdgSelect" runat="server" />
                    <div style="display:none">
                        <asp:Label ID="LBdgAcmNo" runat="server" Text='<%# Eval("acmNo") %>' />
                        <asp:Label ID="LBdgAcmNo1" runat="server" Text='<%# Eval("acmNo1") %>' />
                        <asp:Label ID="LBdgAcmNo2" runat="server" Text='<%# Eval("acmNo2") %>' />
                        <asp:Label ID="LBdgAcvNo" runat="server" Text='<%# Eval("acvNo") %>' />
                        <asp:Label ID="LBdgAcvNo1" runat="server" Text='<%# Eval("acvNo1") %>' />
                        <asp:Label ID="LBdgAcvNo2" runat="server" Text='<%# Eval("acvNo2") %>' />
                        <asp:Label ID="LBdgAcpPayYear" runat="server" Text='<%# Eval("acpPayYear") %>' />
                        <asp:Label ID="LBdgAcpPayNo" runat="server" Text='<%# Eval("acpPayNo") %>' />
                        <asp:Label ID="LBdgAcvSubNo" runat="server" Text='<%# Eval("acvSubNo") %>' />
                        <asp:Label ID="LBdgAcpPayNo1" runat="server" Text='<%# Eval("acpPayNo1") %>' />
                        <asp:Label ID="LBdgAcvSubNo1" runat="server" Text='<%# Eval("acvSubNo1") %>' />
                        <asp:Label ID="LBdgAcvOutlayCode" runat="server" Text='<%# Eval("acvOutlayCode") %>' />
                        <asp:Label ID="LBdgAcvPlanCode" runat="server" Text='<%# Eval("acvPlanCode") %>' />
                        <asp:Label ID="LBdgAcvOutlayYear" runat="server" Text='<%# Eval("acvOutlayYear") %>' />
                        <asp:Label ID="LBdgAcvWTranID" runat="server" Text='<%# Eval("acvWTranID") %>' />
                        <asp:Label ID="LBdgAcvWTranBNo" runat="server" Text='<%# Eval("acvWTranBNo") %>' />
                        <asp:Label ID="LBdgSelectFlag" runat="server" Text='<%# Eval("selectFlag") %>' />
                        <asp:Label ID="LBdgAcvWExchNo" runat="server" Text='<%# Eval("acvWExchNo") %>' />
                        <asp:Label ID="LBdgAcvWExchNo1" runat="server" Text='<%# Eval("acvWExchNo1") %>' />
                        <asp:Label ID="LBdgActKeys" runat="server" Text='<%# Eval("actKeys") %>' />
                    </div>
                </ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="年度"><ItemTemplate><asp:Label ID="LBdgAcmYear" runat="server" Text='<%# Eval("acmYear") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="字號"><ItemTemplate><asp:Label ID="LBdgAcmWordNum" runat="server" Text='<%# Eval("acmWordNum") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="組號"><ItemTemplate><asp:Label ID="LBdgAcpGroupNo" runat="server" Text='<%# Eval("acpGroupNo") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="帳務種類"><ItemTemplate><asp:Label ID="LBdgAcvAccKindName" runat="server" Text='<%# Eval("accKindName") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="預算來源機關"><ItemTemplate><asp:Label ID="LBdgAcvBgtSourName" runat="server" Text='<%# Eval("orgName") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="分錄號"><ItemTemplate><asp:Label ID="LBdgTrnEntryNo" runat="server" Text='<%# Eval("trnEntryNo") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="工作計畫"><ItemTemplate><asp:Label ID="LBdgWorkPlanName" runat="server" Text='<%# Eval("WorkPlanName") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="分支計畫"><ItemTemplate><asp:Label ID="LBdgSubPlanName" runat="server" Text='<%# Eval("SubPlanName") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="預算科項"><ItemTemplate><asp:Label ID="LBdgOulName" runat="server" Text='<%# Eval("oulOutlayName") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="金額"><ItemTemplate><asp:Label ID="LBdgAcvMoney" runat="server" Text='<%# Eval("acvMoney", "{0:#,0.##}") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="摘要"><ItemTemplate><asp:Label ID="LBdgAcvMemo" runat="server" Text='<%# Eval("acvMemo") %>' /></ItemTemplate></asp:TemplateColumn>
            </Columns>
        </asp:DataGrid>
        <asp:Button ID="Selected" runat="server" Text="選取" />
        <asp:Button ID="SelectedAll" runat="server" Text="全部選取" />
        <asp:Button ID="Remove" runat="server" Text="移除" />
        <asp:Button ID="ReMoveAll" runat="server" Text="全部移除" />
        <h4>已選取</h4>
        <asp:Label ID="Label1" runat="server" ForeColor="Red" />
        <asp:DataGrid ID="DataGrid2" runat="server" AutoGenerateColumns="False" CellPadding="3">
            <HeaderStyle BackColor="#DDEEFF" />
            <Columns>
                <asp:TemplateColumn HeaderText="選取"><ItemTemplate>
                    <asp:CheckBox ID="CBdgSelect" runat="server" />
                    <div style="display:none">
                        <asp:Label ID="LBdgAcmNo" runat="server" Text='<%# Eval("acmNo") %>' />
                        <asp:Label ID="LBdgAcmNo1" runat="server" Text='<%# Eval("acmNo1") %>' />
                        <asp:Label ID="LBdgAcmNo2" runat="server" Text='<%# Eval("acmNo2") %>' />
                        <asp:Label ID="LBdgAcvNo" runat="server" Text='<%# Eval("acvNo") %>' />
                        <asp:Label ID="LBdgAcvNo1" runat="server" Text='<%# Eval("acvNo1") %>' />
                        <asp:Label ID="LBdgAcvNo2" runat="server" Text='<%# Eval("acvNo2") %>' />
                        <asp:Label ID="LBdgAcpPayYear" runat="server" Text='<%# Eval("acpPayYear") %>' />
                        <asp:Label ID="LBdgAcpPayNo" runat="server" Text='<%# Eval("acpPayNo") %>' />
                        <asp:Label ID="LBdgAcvSubNo" runat="server" Text='<%# Eval("acvSubNo") %>' />
                        <asp:Label ID="LBdgAcpPayNo1" runat="server" Text='<%# Eval("acpPayNo1") %>' />
                        <asp:Label ID="LBdgAcvSubNo1" runat="server" Text='<%# Eval("acvSubNo1") %>' />
                        <asp:Label ID="LBdgAcvOutlayCode" runat="server" Text='<%# Eval("acvOutlayCode") %>' />
                        <asp:Label ID="LBdgAcvPlanCode" runat="server" Text='<%# Eval("acvPlanCode") %>' />
                        <asp:Label ID="LBdgAcvOutlayYear" runat="server" Text='<%# Eval("acvOutlayYear") %>' />
                        <asp:Label ID="LBdgAcvWTranID" runat="server" Text='<%# Eval("acvWTranID") %>' />
                        <asp:Label ID="LBdgAcvWTranBNo" runat="server" Text='<%# Eval("acvWTranBNo") %>' />
                        <asp:Label ID="LBdgSelectFlag" runat="server" Text='<%# Eval("selectFlag") %>' />
                        <asp:Label ID="LBdgAcvWExchNo" runat="server" Text='<%# Eval("acvWExchNo") %>' />
                        <asp:Label ID="LBdgAcvWExchNo1" runat="server" Text='<%# Eval("acvWExchNo1") %>' />
                        <asp:Label ID="LBdgActKeys" runat="server" Text='<%# Eval("actKeys") %>' />
                    </div>
                </ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="年度"><ItemTemplate><asp:Label ID="LBdgAcmYear" runat="server" Text='<%# Eval("acmYear") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="字號"><ItemTemplate><asp:Label ID="LBdgAcmWordNum" runat="server" Text='<%# Eval("acmWordNum") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="組號"><ItemTemplate><asp:Label ID="LBdgAcpGroupNo" runat="server" Text='<%# Eval("acpGroupNo") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="帳務種類"><ItemTemplate><asp:Label ID="LBdgAcvAccKindName" runat="server" Text='<%# Eval("accKindName") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="預算來源機關"><ItemTemplate><asp:Label ID="LBdgAcvBgtSourName" runat="server" Text='<%# Eval("orgName") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="分錄號"><ItemTemplate><asp:Label ID="LBdgTrnEntryNo" runat="server" Text='<%# Eval("trnEntryNo") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="工作計畫"><ItemTemplate><asp:Label ID="LBdgWorkPlanName" runat="server" Text='<%# Eval("WorkPlanName") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="分支計畫"><ItemTemplate><asp:Label ID="LBdgSubPlanName" runat="server" Text='<%# Eval("SubPlanName") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="預算科項"><ItemTemplate><asp:Label ID="LBdgOulName" runat="server" Text='<%# Eval("oulOutlayName") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="金額"><ItemTemplate><asp:Label ID="LBdgAcvMoney" runat="server" Text='<%# Eval("acvMoney", "{0:#,0.##}") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="摘要"><ItemTemplate><asp:Label ID="LBdgAcvMemo" runat="server" Text='<%# Eval("acvMemo") %>' /></ItemTemplate></asp:TemplateColumn>
            </Columns>
        </asp:DataGrid>
        <input type="hidden" id="TBSessionID" runat="server" />
        <input type="button" id="btnOK" runat="server" value="確定"
            onclick="window.returnValue = document.getElementById('TBSessionID').value; window.close();" />
    </form>
</body>
</html>
