<%@ Page Title="Rapport - Paramètre" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="rpt0.aspx.vb" Inherits="SES.rpt0" %>
<asp:Content ID="Content1" ContentPlaceHolderID="MainContent" runat="server">
    <asp:Label ID="lblSES_Info" runat="server" CssClass="sesInfo" />
    <h2><asp:Image ID="Image1" runat="server" AlternateText="" /> <asp:Label ID="Label304" runat="server" Text="Rapport - Paramètre" /></h2>
</asp:Content>
