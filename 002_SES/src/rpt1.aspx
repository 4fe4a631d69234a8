<%@ Page Title="Rapport - Détail" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="rpt1.aspx.vb" Inherits="SES.rpt1" %>
<asp:Content ID="Content1" ContentPlaceHolderID="MainContent" runat="server">
    <asp:Label ID="lblSES_Info" runat="server" CssClass="sesInfo" />
    <h2><asp:Image ID="Image1" runat="server" AlternateText="" /> <asp:Label ID="Label304" runat="server" Text="Rapport - Détail" /></h2>
</asp:Content>
