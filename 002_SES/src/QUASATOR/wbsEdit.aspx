<%@ Page AutoEventWireup="false" CodeBehind="wbsEdit.aspx.vb" Inherits="QUASATOR.wbsEdit" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>SES - WBS</title>
    <script type="text/javascript">
        // Ferme le dialogue et réaffiche la liste.
        function closeFormTiny() {
            if (window.opener) { window.opener.location.reload(); window.close(); }
            else if (window.parent !== window) { window.parent.location.reload(); }
            else { window.location.href = '/wbs.aspx'; }
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:UpdatePanel ID="UpdatePanelMain" runat="server">
            <ContentTemplate>
                <h3><asp:Image ID="Image1" runat="server" AlternateText="" /> <asp:Label ID="Label304" runat="server" Text="WBS" /></h3>
                <p><asp:Label ID="lblParent" runat="server" Text="Parent" AssociatedControlID="txtParent" /> <asp:TextBox ID="txtParent" runat="server" ReadOnly="true" /></p>
                <p><asp:Label ID="Label233" runat="server" Text="Code" AssociatedControlID="txtCode" /> <asp:TextBox ID="txtCode" runat="server" /></p>
                <p><asp:Label ID="Label236" runat="server" Text="Nom" AssociatedControlID="txtNom" /> <asp:TextBox ID="txtNom" runat="server" /></p>
                <p><asp:Label ID="lblWarning" runat="server" ForeColor="Red" /></p>
                <asp:Button ID="btnEnregistrer" runat="server" Text="Enregistrer" />
                <asp:Button ID="btnAnnuler" runat="server" Text="Annuler" OnClientClick="closeFormTiny(); return false;" />
                <asp:HiddenField ID="lblID" runat="server" />
                <asp:HiddenField ID="lblEnID" runat="server" />
                <asp:HiddenField ID="lblParentID" runat="server" />
                <asp:HiddenField ID="lblParentCodeWBS" runat="server" />
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
