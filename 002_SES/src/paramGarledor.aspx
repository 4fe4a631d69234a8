<%@ Page Title="Paramètre" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="paramGarledor.aspx.vb" Inherits="SES.paramGarledor" %>
<asp:Content ID="Content1" ContentPlaceHolderID="MainContent" runat="server">
    <asp:Label ID="lblSES_Info" runat="server" CssClass="sesInfo" />
    <h2><asp:Image ID="Image1" runat="server" AlternateText="" Visible="false" /> <asp:Label ID="Label304" runat="server" Text="Paramètres de l'estimation" /></h2>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:Panel ID="pnlFrame0" runat="server">
                <div id="divWarning" runat="server"><asp:Label ID="lblWarning" runat="server" ForeColor="Red" /></div>
            </asp:Panel>
        </ContentTemplate>
    </asp:UpdatePanel>
    <%-- The form stays outside the Panel and the UpdatePanel: under Mono a multi-line TextBox inside a
         WebControl container gets the writer's indentation (tabs) in its text, which a Save would keep. --%>
    <div id="divForm" runat="server">
        <table>
            <tr><th colspan="2" align="left"><asp:Label ID="Label317" runat="server" Text="Projet" /></th></tr>
            <tr><td><asp:Label ID="Label303" runat="server" Text="No de projet" AssociatedControlID="txtProjNo" /></td>
                <td><asp:TextBox ID="txtProjNo" runat="server" Width="120px" /></td></tr>
            <tr><td><asp:Label ID="Label313" runat="server" Text="Titre du projet" AssociatedControlID="txtProjTitre" /></td>
                <td><asp:TextBox ID="txtProjTitre" runat="server" Width="400px" /></td></tr>
            <tr><td><asp:Label ID="Label316" runat="server" Text="Chargé de projet" AssociatedControlID="txtProjChargerProjet" /></td>
                <td><asp:TextBox ID="txtProjChargerProjet" runat="server" Width="250px" /></td></tr>

            <tr><th colspan="2" align="left"><asp:Label ID="Label302" runat="server" Text="Client" /></th></tr>
            <tr><td><asp:Label ID="Label314" runat="server" Text="Nom du client" AssociatedControlID="txtCientNom" /></td>
                <td><asp:TextBox ID="txtCientNom" runat="server" Width="250px" /></td></tr>
            <tr><td><asp:Label ID="Label311" runat="server" Text="Contact" AssociatedControlID="txtClientContact" /></td>
                <td><asp:TextBox ID="txtClientContact" runat="server" Width="250px" /></td></tr>

            <tr><th colspan="2" align="left"><asp:Label ID="Label279" runat="server" Text="Estimation" /></th></tr>
            <tr><td><asp:Label ID="Label281" runat="server" Text="Code" AssociatedControlID="txtCode" /></td>
                <td><asp:TextBox ID="txtCode" runat="server" Width="120px" /></td></tr>
            <tr><td><asp:Label ID="Label280" runat="server" Text="Titre" AssociatedControlID="txtTitre" /></td>
                <td><asp:TextBox ID="txtTitre" runat="server" Width="400px" /></td></tr>
            <tr><td><asp:Label ID="lbType78" runat="server" Text="*" /> <asp:Label ID="Label315" runat="server" Text="Employé" AssociatedControlID="ddEmploye" /></td>
                <td><asp:DropDownList ID="ddEmploye" runat="server" Width="250px" /></td></tr>
            <tr><td><asp:Label ID="lbType79" runat="server" Text="*" /> <asp:Label ID="Label306" runat="server" Text="Bureau" AssociatedControlID="ddBureau" /></td>
                <td><asp:DropDownList ID="ddBureau" runat="server" Width="250px" /></td></tr>
            <tr><td><asp:Label ID="lbType80" runat="server" Text="*" /> <asp:Label ID="Label307" runat="server" Text="Étape" AssociatedControlID="ddEtape" /></td>
                <td><asp:DropDownList ID="ddEtape" runat="server" Width="250px" /></td></tr>
            <tr><td><asp:Label ID="lbType87" runat="server" Text="*" /> <asp:Label ID="Label308" runat="server" Text="Statut" AssociatedControlID="ddStatut" /></td>
                <td><asp:DropDownList ID="ddStatut" runat="server" Width="250px" /></td></tr>
            <tr><td><asp:Label ID="lbType88" runat="server" Text="*" /> <asp:Label ID="Label305" runat="server" Text="Sorte d'item" AssociatedControlID="ddSorteItem" /></td>
                <td><asp:DropDownList ID="ddSorteItem" runat="server" Width="250px" /></td></tr>
            <tr><td><asp:Label ID="lbType89" runat="server" Text="*" /> <asp:Label ID="Label283" runat="server" Text="Modèle de taux" AssociatedControlID="ddTaux" /></td>
                <td><asp:DropDownList ID="ddTaux" runat="server" Width="250px" /></td></tr>
            <tr><td><asp:Label ID="lbType90" runat="server" Text="*" /> <asp:Label ID="Label282" runat="server" Text="Langue" AssociatedControlID="ddLangue" /></td>
                <td><asp:DropDownList ID="ddLangue" runat="server" Width="250px" /></td></tr>

            <tr><th colspan="2" align="left"><asp:Label ID="Label289" runat="server" Text="Dates" /></th></tr>
            <tr><td><asp:Label ID="lbType81" runat="server" Text="*" /> <asp:Label ID="Label290" runat="server" Text="Date de proposition" /></td>
                <td><ig:WebDatePicker ID="wdDateProposition" runat="server" /></td></tr>
            <tr><td><asp:Label ID="Label291" runat="server" Text="Date de création" /></td>
                <td><ig:WebDatePicker ID="wdCreationDate" runat="server" /></td></tr>
            <tr><td><asp:Label ID="Label312" runat="server" Text="Créé par" AssociatedControlID="txtCreationPar" /></td>
                <td><asp:TextBox ID="txtCreationPar" runat="server" Width="250px" /></td></tr>
            <tr><td><asp:Label ID="Label293" runat="server" Text="Description" AssociatedControlID="txtDescription" /></td>
                <td><asp:TextBox ID="txtDescription" runat="server" TextMode="MultiLine" Rows="4" Width="400px" /></td></tr>

            <tr><th colspan="2" align="left"><asp:Label ID="Label274" runat="server" Text="Pourcentages" /></th></tr>
            <tr><td><asp:Label ID="Label275" runat="server" Text="Escompte" /> <asp:Label ID="Label294" runat="server" Text="(sur les taux)" /></td>
                <td><ig:WebPercentEditor ID="txtPourcEscompte" runat="server" Width="80px" /></td></tr>
            <tr><td><asp:Label ID="Label276" runat="server" Text="Imprévus" /> <asp:Label ID="Label295" runat="server" Text="(sur le total)" /></td>
                <td><ig:WebPercentEditor ID="txtPourcImprevue" runat="server" Width="80px" /></td></tr>
            <tr><td><asp:Label ID="Label278" runat="server" Text="Majoration" /> <asp:Label ID="Label277" runat="server" Text="(sur les dépenses)" /></td>
                <td><ig:WebPercentEditor ID="txtPourcMajDepense" runat="server" Width="80px" /></td></tr>
            <tr><td><asp:Label ID="Label309" runat="server" Text="Majoration" /> <asp:Label ID="Label310" runat="server" Text="(sur la sous-traitance)" /></td>
                <td><ig:WebPercentEditor ID="txtPourcMajSousTraitant" runat="server" Width="80px" /></td></tr>
        </table>
        <asp:Button ID="btnSave" runat="server" Text="Enregistrer" />
        <asp:Button ID="btnCancel" runat="server" Text="Annuler" CausesValidation="false" />
    </div>
    <asp:UpdatePanel ID="UpdatePanel3" runat="server">
        <ContentTemplate>
            <asp:Panel ID="pnlBoxMessage" runat="server" Visible="false" CssClass="boite">
                <p><asp:Label ID="lblboxMessage" runat="server" /></p>
                <asp:Button ID="btnBoxClose" runat="server" Text="Fermer" />
            </asp:Panel>
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:HiddenField ID="lblID" runat="server" />
    <asp:HiddenField ID="lblProjID" runat="server" />
</asp:Content>
