<%@ Page Title="Accueil" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="default.aspx.vb" Inherits="SES._default" %>
<asp:Content ID="Content1" ContentPlaceHolderID="MainContent" runat="server">
    <asp:Label ID="lblSES_Info" runat="server" CssClass="sesInfo" />
    <h2><asp:Image ID="Image2" runat="server" AlternateText="" /> <asp:Label ID="Label1" runat="server" Text="Bienvenue dans SES" /></h2>
    <p><asp:Image ID="Image3" runat="server" AlternateText="" /> Choisissez une section dans le menu.</p>
</asp:Content>
