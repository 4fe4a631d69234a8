<%@ Page AutoEventWireup="false" CodeBehind="disciplineDelete.aspx.vb" Inherits="SES.disciplineDelete" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>SES - Supprimer</title>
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
                <asp:Panel ID="pnlProjet" runat="server">
                    <h3><asp:Label ID="lblTitre" runat="server" Text="Voulez-vous supprimer cet élément ?" /></h3>
                    <p><asp:Label ID="lblWBS" runat="server" /></p>
                    <p><asp:Label ID="lblWarning" runat="server" ForeColor="Red" Visible="false" Text="Avertissement - Il y a des heures associées à cet élément" /></p>
                    <asp:Button ID="btnYes" runat="server" Text="Oui" />
                    <asp:Button ID="btnNo" runat="server" Text="Non" OnClientClick="closeFormTiny(); return false;" />
                    <asp:HiddenField ID="lblID" runat="server" />
                    <asp:HiddenField ID="lblEnID" runat="server" />
                </asp:Panel>
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
