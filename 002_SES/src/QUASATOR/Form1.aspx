<%@ Page AutoEventWireup="false" CodeBehind="Form1.aspx.vb" Inherits="QUASATOR.WebForm1" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>SES - Formulaire</title>
</head>
<body>
    <form id="form1" runat="server">
        <h3><asp:Label ID="Label302" runat="server" Text="Grille" /></h3>
        <ig:WebDataGrid ID="WebDataGrid1" runat="server" />
        <asp:Button ID="Button1" runat="server" Text="Rafraîchir" />
        <h3><asp:Label ID="Label303" runat="server" Text="Grille hiérarchique" /></h3>
        <ig:WebHierarchicalDataGrid ID="WebHierarchicalDataGrid1" runat="server" />
    </form>
</body>
</html>
