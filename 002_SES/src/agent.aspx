<%@ Page AutoEventWireup="false" CodeBehind="agent.aspx.vb" Inherits="SES.agent" %>
<!DOCTYPE html>
<html>
<head><title>SES - Authentification</title></head>
<body></body>
</html>
