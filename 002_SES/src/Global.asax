<%@ Application Inherits="SES.Global_asax" CodeBehind="Global.asax.vb" %>
