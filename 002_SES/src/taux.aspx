<%@ Page AutoEventWireup="false" CodeBehind="taux.aspx.vb" Inherits="SES.tauxCYLAVEL" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>SES - Taux</title>
    <style type="text/css">
        body { font-family: Arial, Helvetica, sans-serif; font-size: 13px; }
        .igg { border-collapse: collapse; margin: 4px 0; }
        .igg th { background: #dde6f0; }
        .boite { border: 2px solid #1f3b5c; padding: 10px; margin: 10px 0; }
    </style>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePartialRendering="false" />
        <asp:HiddenField ID="lblID" runat="server" />
        <h2><asp:Image ID="Image2" runat="server" AlternateText="" Visible="false" /> <asp:Label ID="Label2" runat="server" Text="Taux" /></h2>
        <asp:Label ID="lblSES_Info" runat="server" />
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <asp:Panel ID="pnlFrame" runat="server">
                    <ig:WebTab ID="WebTabMain" runat="server">
                        <h3><asp:Label ID="Label303" runat="server" Text="Taux standards de l'année" /></h3>
                        <ig:WebDataGrid ID="gridTauxListe" runat="server">
                            <Behaviors><Selection RowSelectType="Multiple" /></Behaviors>
                        </ig:WebDataGrid>
                        <asp:Button ID="btnAdd" runat="server" Text="Ajouter les taux cochés" />
                        <asp:Button ID="btnDelete" runat="server" Text="Retirer les taux choisis cochés" />

                        <h3><asp:Label ID="Label1" runat="server" Text="Taux des employés" /></h3>
                        <ig:WebDataGrid ID="gridTauxListeEmploye" runat="server">
                            <Behaviors><Selection RowSelectType="Multiple" /></Behaviors>
                        </ig:WebDataGrid>
                        <asp:Button ID="btnAddEmploye" runat="server" Text="Ajouter les employés cochés" />
                        <asp:Button ID="btnDeleteEmploye" runat="server" Text="Retirer les taux choisis cochés" />

                        <h3><asp:Label ID="Label302" runat="server" Text="Taux choisis" /></h3>
                        <ig:WebDataGrid ID="gridDestination" runat="server">
                            <Behaviors><Selection RowSelectType="Multiple" /></Behaviors>
                        </ig:WebDataGrid>
                    </ig:WebTab>
                    <asp:Button ID="btnCancel" runat="server" Text="Annuler" />
                </asp:Panel>
            </ContentTemplate>
        </asp:UpdatePanel>
        <asp:UpdatePanel ID="UpdatePanel2" runat="server">
            <ContentTemplate>
                <asp:Panel ID="pnlBoxMessage" runat="server" Visible="false" CssClass="boite">
                    <p><asp:Label ID="lblboxMessage1" runat="server" /></p>
                    <p><asp:Label ID="lblboxMessage2" runat="server" /></p>
                    <asp:Button ID="btnBoxClose" runat="server" Text="Fermer" />
                </asp:Panel>
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
