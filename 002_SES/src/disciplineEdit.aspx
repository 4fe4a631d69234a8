<%@ Page AutoEventWireup="false" CodeBehind="disciplineEdit.aspx.vb" Inherits="SES.disciplineEdit" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>SES - Modifier</title>
    <script type="text/javascript">
        // Ferme le dialogue et réaffiche la liste.
        function closeFormTiny() {
            if (window.opener) { window.opener.location.reload(); window.close(); }
            else if (window.parent !== window) { window.parent.location.reload(); }
            else { window.location.href = '/discipline.aspx'; }
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:UpdatePanel ID="UpdatePanelMain" runat="server">
            <ContentTemplate>
                <p><asp:Label ID="lblParentTitle" runat="server" Text="Parent : " /><asp:Label ID="lblParentNom" runat="server" /></p>
                <h3><asp:Label ID="lblDisciplineTitle" runat="server" Text="Discipline" /></h3>
                <p><asp:Label ID="Label233" runat="server" Text="Code" AssociatedControlID="txtCode" /> <asp:TextBox ID="txtCode" runat="server" /></p>
                <p><asp:Label ID="Label236" runat="server" Text="Nom" AssociatedControlID="txtNom" /> <asp:TextBox ID="txtNom" runat="server" /></p>
                <p><asp:Label ID="Label306" runat="server" Text="Actif" /> <asp:CheckBox ID="chkActif" runat="server" Checked="true" /></p>
                <p><asp:Label ID="lblWarning" runat="server" ForeColor="Red" /></p>
                <asp:Button ID="btnEnregistrer" runat="server" Text="Enregistrer" />
                <asp:Button ID="btnAnnuler" runat="server" Text="Annuler" OnClientClick="closeFormTiny(); return false;" />
                <asp:HiddenField ID="lblID" runat="server" />
                <asp:HiddenField ID="lblParentID" runat="server" />
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
