<%@ Page AutoEventWireup="false" CodeBehind="../_error.aspx.vb" Inherits="SES._error" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>SES - Erreur</title></head>
<body>
    <form id="form1" runat="server">
        <h2><asp:Label ID="lblErrorMsg1" runat="server" /></h2>
        <p><asp:Label ID="lblErrorMsg2" runat="server" /></p>
        <asp:Panel ID="pnlMain" runat="server">
            <h3><asp:Label ID="lblErreurEntete" runat="server" Text="Détail de l'erreur" /></h3>
            <p><asp:Label ID="lblTitleMsg" runat="server" Text="Message : " /><asp:Label ID="lblExMsg" runat="server" /></p>
            <p><asp:Label ID="lblTitlePage" runat="server" Text="Page : " /><asp:Label ID="lblExPage" runat="server" /></p>
            <p><asp:Label ID="lblTileMsgDetail" runat="server" Text="Détail : " /><asp:Label ID="lblExMsgDetail" runat="server" /></p>
            <pre><asp:Label ID="lbExMsgInnerTrace" runat="server" /></pre>
        </asp:Panel>
    </form>
</body>
</html>
