<%@ Page Title="Discipline" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="discipline.aspx.vb" Inherits="SES.discipline" %>
<asp:Content ID="Content1" ContentPlaceHolderID="MainContent" runat="server">
    <asp:HiddenField ID="lblEnID" runat="server" />
    <asp:Label ID="lblSES_Info" runat="server" CssClass="sesInfo" />
    <h2><asp:Image ID="Image1" runat="server" AlternateText="" Visible="false" /> <asp:Label ID="Label304" runat="server" Text="Disciplines" /></h2>
    <p>
        <asp:Button ID="btnAdd" runat="server" Text="Ajouter" CausesValidation="false"
            OnClientClick="window.open('disciplineEdit.aspx?id=0&parentid=0', 'disciplineDialog'); return false;" />
        <asp:Button ID="btnRefresh" runat="server" Text="Rafraîchir" />
    </p>
    <ig:WebHierarchicalDataGrid ID="whdg" runat="server" AutoGenerateColumns="false">
        <Columns>
            <ig:BoundDataField Key="id" DataFieldName="id"><Header Text="No" /></ig:BoundDataField>
            <ig:BoundDataField Key="nom" DataFieldName="nom"><Header Text="Discipline" /></ig:BoundDataField>
        </Columns>
        <Bands>
            <ig:Band Key="SousDiscipline" DataMember="SousDiscipline" AutoGenerateColumns="false">
                <Columns>
                    <ig:BoundDataField Key="id" DataFieldName="id"><Header Text="No" /></ig:BoundDataField>
                    <ig:BoundDataField Key="nom" DataFieldName="nom"><Header Text="Sous-discipline" /></ig:BoundDataField>
                </Columns>
            </ig:Band>
        </Bands>
    </ig:WebHierarchicalDataGrid>
</asp:Content>
