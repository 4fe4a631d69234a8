<%@ Page AutoEventWireup="false" CodeBehind="stats.aspx.vb" Inherits="SES.stats" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>SES - Témoins</title></head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="lblStats" runat="server" />
    </form>
</body>
</html>
