<%@ Page Title="Tempo" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="heureModele.aspx.vb" Inherits="SES.heureModele" %>
<asp:Content ID="Content1" ContentPlaceHolderID="MainContent" runat="server">
    <asp:HiddenField ID="lblEnID" runat="server" />
    <asp:Label ID="lblSES_Info" runat="server" CssClass="sesInfo" />
    <h2><asp:Image ID="Image1" runat="server" AlternateText="" Visible="false" /> <asp:Label ID="Label304" runat="server" Text="Heures du modèle" /></h2>
    <table>
        <tr><td><asp:Label ID="Label307" runat="server" Text="Chargé de projet" AssociatedControlID="txtProjChargerProjet" /></td>
            <td><asp:TextBox ID="txtProjChargerProjet" runat="server" Width="250px" /></td></tr>
        <tr><td><asp:Label ID="Label303" runat="server" Text="WBS" AssociatedControlID="ddWBS" /></td>
            <td><asp:DropDownList ID="ddWBS" runat="server" Width="250px" /></td></tr>
        <tr><td><asp:Label ID="Label305" runat="server" Text="Discipline" AssociatedControlID="ddDiscipline" /></td>
            <td><asp:DropDownList ID="ddDiscipline" runat="server" Width="250px" AutoPostBack="true" /></td></tr>
        <tr><td><asp:Label ID="Label306" runat="server" Text="Sous-discipline" AssociatedControlID="ddSousDiscipline" /></td>
            <td><asp:DropDownList ID="ddSousDiscipline" runat="server" Width="250px" /></td></tr>
    </table>
    <ig:WebHierarchicalDataGrid ID="whdg" runat="server" AutoGenerateColumns="false">
        <Columns>
            <ig:BoundDataField Key="niv1_id" DataFieldName="niv1_id"><Header Text="Niveau 1" /></ig:BoundDataField>
            <ig:BoundDataField Key="nom" DataFieldName="nom"><Header Text="Item" /></ig:BoundDataField>
        </Columns>
        <Bands>
            <ig:Band Key="Niv2" DataMember="Niv2" AutoGenerateColumns="false">
                <Columns>
                    <ig:BoundDataField Key="niv2_id" DataFieldName="niv2_id"><Header Text="Niveau 2" /></ig:BoundDataField>
                    <ig:BoundDataField Key="nom" DataFieldName="nom"><Header Text="Item" /></ig:BoundDataField>
                </Columns>
                <Bands>
                    <ig:Band Key="Niv3" DataMember="Niv3" AutoGenerateColumns="false">
                        <Columns>
                            <ig:BoundDataField Key="niv3_id" DataFieldName="niv3_id"><Header Text="Niveau 3" /></ig:BoundDataField>
                            <ig:BoundDataField Key="nom" DataFieldName="nom"><Header Text="Item" /></ig:BoundDataField>
                            <ig:BoundDataField Key="col1" DataFieldName="col1" Editable="true"><Header Text="Heures 1" /></ig:BoundDataField>
                            <ig:BoundDataField Key="col2" DataFieldName="col2" Editable="true"><Header Text="Heures 2" /></ig:BoundDataField>
                        </Columns>
                    </ig:Band>
                </Bands>
            </ig:Band>
        </Bands>
    </ig:WebHierarchicalDataGrid>
    <asp:Button ID="btnSave" runat="server" Text="Enregistrer" />
</asp:Content>
