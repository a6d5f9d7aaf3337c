<%@ Page AutoEventWireup="false" Inherits="_Default" %>
<%@ Register Src="~/UserControl/Menu.ascx" TagName="Menu" TagPrefix="uc" %>
<%@ Register Src="~/UserControl/Footer.ascx" TagName="Footer" TagPrefix="uc" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>Inventory</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Menu ID="menu" runat="server" />
        <div id="cpanel" runat="server"></div>
        <div id="pnlAlertDocumentBatch" runat="server">
            <h2><asp:Label ID="lblAlertDocumentBatch" runat="server" /></h2>
            <div id="dvNotApproveBatch" runat="server"></div>
        </div>
        <h2><asp:Label ID="lblNotApprove" runat="server" /></h2>
        <div id="NotApprove" runat="server"></div>
        <h2><asp:Label ID="lblOtherBranch" runat="server" /></h2>
        <div id="OtherBranch" runat="server"></div>
        <h2><asp:Label ID="lblPODocument" runat="server" /></h2>
        <div id="PODocument" runat="server"></div>
        <%-- Column titles: the page copies their texts into the tables of the panels. --%>
        <asp:Label ID="lblDocumentNumber" runat="server" Visible="false" />
        <asp:Label ID="lblDocumentDate" runat="server" Visible="false" />
        <asp:Label ID="lblDocumentNumberOtherInv" runat="server" Visible="false" />
        <asp:Label ID="lblFromInventory" runat="server" Visible="false" />
        <asp:Label ID="lblDocumentDateOtherInv" runat="server" Visible="false" />
        <asp:Label ID="lblNewRODocument" runat="server" Visible="false" />
        <asp:Label ID="lblClick" runat="server" Visible="false" />
        <asp:Label ID="lblRemark" runat="server" Visible="false" />
        <asp:Label ID="lblInventory" runat="server" Visible="false" />
        <asp:Label ID="lblToInventory" runat="server" Visible="false" />
        <asp:Label ID="lblVendor" runat="server" Visible="false" />
        <asp:Label ID="lblApproveDate" runat="server" Visible="false" />
        <asp:Label ID="lblInvoiceRef" runat="server" Visible="false" />
        <uc:Footer ID="Footer1" runat="server" />
    </form>
</body>
</html>
