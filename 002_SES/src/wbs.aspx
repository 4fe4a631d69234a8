<%@ Page Title="WBS" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="wbs.aspx.vb" Inherits="SES.wbs" %>
<asp:Content ID="Content1" ContentPlaceHolderID="MainContent" runat="server">
    <asp:HiddenField ID="lblEnID" runat="server" />
    <asp:Label ID="lblSES_Info" runat="server" CssClass="sesInfo" />
    <h2><asp:Image ID="Image1" runat="server" AlternateText="" Visible="false" /> <asp:Label ID="Label304" runat="server" Text="WBS" /></h2>
    <p>
        <asp:Button ID="btnAdd" runat="server" Text="Ajouter un WBS" CausesValidation="false"
            OnClientClick="window.open('QUASATOR/wbsEdit.aspx?enid=' + document.querySelector('input[name$=lblEnID]').value + '&id=0&parentid=0', 'wbsDialog'); return false;" />
        <asp:Button ID="btnRefresh" runat="server" Text="Rafraîchir" />
    </p>
    <ig:WebDataGrid ID="gridMain" runat="server" AutoGenerateColumns="false">
        <Columns>
            <ig:BoundDataField Key="id" DataFieldName="id" Hidden="true" />
            <ig:BoundDataField Key="codeWBS" DataFieldName="codeWBS"><Header Text="Code WBS" /></ig:BoundDataField>
            <ig:BoundDataField Key="code" DataFieldName="code"><Header Text="Code" /></ig:BoundDataField>
            <ig:BoundDataField Key="nom" DataFieldName="nom"><Header Text="Nom" /></ig:BoundDataField>
            <ig:HyperLinkField Key="ajouter" Text="Ajouter un enfant" Target="wbsDialog"
                DataNavigateUrlFields="enID,id" DataNavigateUrlFormatString="QUASATOR/wbsEdit.aspx?enid={0}&id=0&parentid={1}" />
            <ig:HyperLinkField Key="modifier" Text="Modifier" Target="wbsDialog"
                DataNavigateUrlFields="enID,id,parentID" DataNavigateUrlFormatString="QUASATOR/wbsEdit.aspx?enid={0}&id={1}&parentid={2}" />
            <ig:HyperLinkField Key="supprimer" Text="Supprimer" Target="wbsDialog"
                DataNavigateUrlFields="enID,id" DataNavigateUrlFormatString="wbsDelete.aspx?enid={0}&id={1}" />
        </Columns>
    </ig:WebDataGrid>
</asp:Content>
