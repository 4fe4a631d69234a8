<%@ Page AutoEventWireup="false" CodeBehind="logoff.aspx.vb" Inherits="SES.logoff" %>
<!DOCTYPE html>
<html>
<head><title>SES - Déconnexion</title></head>
<body><p>Vous êtes déconnecté.</p></body>
</html>
