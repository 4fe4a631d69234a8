<%@ Page Title="Recherche" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="recherche.aspx.vb" Inherits="SES.recherche" %>
<asp:Content ID="Content1" ContentPlaceHolderID="MainContent" runat="server">
    <asp:Label ID="lblSES_Info" runat="server" CssClass="sesInfo" />
    <h2><asp:Image ID="Image2" runat="server" AlternateText="" /> <asp:Label ID="Label1" runat="server" Text="Recherche" /></h2>
</asp:Content>
