<%@ Page Title="Taux" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="tauxGarledor.aspx.vb" Inherits="SES.tauxGarledor" %>
<asp:Content ID="Content1" ContentPlaceHolderID="MainContent" runat="server">
    <asp:HiddenField ID="lblID" runat="server" />
    <asp:Label ID="lblSES_Info" runat="server" CssClass="sesInfo" />
    <h2><asp:Image ID="Image1" runat="server" AlternateText="" Visible="false" /> <asp:Label ID="Label304" runat="server" Text="Taux" /></h2>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Panel ID="pnlFrame" runat="server">
                <ig:WebTab ID="WebTabMain" runat="server">
                    <h3><asp:Label ID="Label303" runat="server" Text="Taux standards de l'année" /></h3>
                    <ig:WebDataGrid ID="gridTauxListe" runat="server" AutoGenerateColumns="false">
                        <Columns>
                            <ig:BoundDataField Key="id" DataFieldName="id" Hidden="true" />
                            <ig:BoundDataField Key="nom" DataFieldName="nom"><Header Text="Classe" /></ig:BoundDataField>
                            <ig:BoundDataField Key="taux" DataFieldName="taux" DataFormatString="{0:0.00} $"><Header Text="Taux" /></ig:BoundDataField>
                            <ig:BoundDataField Key="ordre" DataFieldName="ordre" Hidden="true" />
                        </Columns>
                        <Behaviors><Selection RowSelectType="Multiple" /></Behaviors>
                    </ig:WebDataGrid>
                    <asp:Button ID="btnAdd" runat="server" Text="Ajouter les taux cochés" />
                    <asp:Button ID="btnDelete" runat="server" Text="Retirer les taux choisis cochés" />

                    <h3><asp:Label ID="Label1" runat="server" Text="Taux des employés" /></h3>
                    <ig:WebDataGrid ID="gridTauxListeEmploye" runat="server" AutoGenerateColumns="false">
                        <Columns>
                            <ig:BoundDataField Key="emp_no" DataFieldName="emp_no"><Header Text="No employé" /></ig:BoundDataField>
                            <ig:BoundDataField Key="nom" DataFieldName="nom"><Header Text="Employé" /></ig:BoundDataField>
                            <ig:BoundDataField Key="classNom" DataFieldName="classNom"><Header Text="Classe" /></ig:BoundDataField>
                            <ig:BoundDataField Key="taux" DataFieldName="taux" DataFormatString="{0:0.00} $"><Header Text="Taux" /></ig:BoundDataField>
                        </Columns>
                        <Behaviors><Selection RowSelectType="Multiple" /></Behaviors>
                    </ig:WebDataGrid>
                    <asp:Button ID="btnAddEmploye" runat="server" Text="Ajouter les employés cochés" />
                    <asp:Button ID="btnDeleteEmploye" runat="server" Text="Retirer les taux choisis cochés" />

                    <h3><asp:Label ID="Label302" runat="server" Text="Taux choisis pour l'estimation" /></h3>
                    <ig:WebDataGrid ID="gridDestination" runat="server" AutoGenerateColumns="false">
                        <Columns>
                            <ig:BoundDataField Key="id" DataFieldName="id" Hidden="true" />
                            <ig:BoundDataField Key="empNo" DataFieldName="empNo"><Header Text="No employé" /></ig:BoundDataField>
                            <ig:BoundDataField Key="nom" DataFieldName="nom"><Header Text="Nom" /></ig:BoundDataField>
                            <ig:BoundDataField Key="taux" DataFieldName="taux" DataFormatString="{0:0.00} $"><Header Text="Taux" /></ig:BoundDataField>
                            <ig:BoundDataField Key="ordre" DataFieldName="ordre"><Header Text="Ordre" /></ig:BoundDataField>
                        </Columns>
                        <Behaviors><Selection RowSelectType="Multiple" /></Behaviors>
                    </ig:WebDataGrid>
                </ig:WebTab>
            </asp:Panel>
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanel2" runat="server">
        <ContentTemplate>
            <asp:Panel ID="pnlBoxMessage" runat="server" Visible="false" CssClass="boite">
                <p><asp:Label ID="lblboxMessage1" runat="server" Text="Un taux à zéro n'est pas ajouté. Employés refusés :" /></p>
                <p><asp:Label ID="lblboxMessage2" runat="server" /></p>
                <asp:Button ID="btnBoxClose" runat="server" Text="Fermer" />
            </asp:Panel>
        </ContentTemplate>
    </asp:UpdatePanel>
</asp:Content>
