<%@ Page Title="Exemple" MasterPageFile="~/Site.Master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="MainContent" runat="server">
    <h2>Page d'exemple</h2>
    <p>Cette page montre le gabarit webAppStyle autour de son contenu.</p>
</asp:Content>
