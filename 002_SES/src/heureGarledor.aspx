<%@ Page Title="Heure" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="heureGarledor.aspx.vb" Inherits="SES.heureGarledor" %>
<asp:Content ID="Content1" ContentPlaceHolderID="MainContent" runat="server">
    <asp:Label ID="lblSES_Info" runat="server" CssClass="sesInfo" />
    <h2><asp:Image ID="Image1" runat="server" AlternateText="" Visible="false" /> <asp:Label ID="Label304" runat="server" Text="Heures" /></h2>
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
