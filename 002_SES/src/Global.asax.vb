Imports System.Web
Imports System.Web.SessionState

''' <summary>
''' Application events: opens the two database connections at startup, seeds each session's state
''' and routes unhandled page errors to the error page.
''' </summary>
Public Class Global_asax
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Se déclenche lorsque l'application est démarrée
        ' Serveur et identifiants (encodés par clsFonctions.f_Encode) viennent des appSettings du web.config.
        Dim strDbServer As String = ConfigurationManager.AppSettings("DbServer")
        ' c_clsSQL points at the Dalrimex catalog and c_clsSQL_SES at the SES catalog; both use
        ' the same server and decoded credentials.
        c_clsSQL = New clsSQL(strDbServer, "Dalrimex", clsFonctions.f_Decode(ConfigurationManager.AppSettings("DbUser")), clsFonctions.f_Decode(ConfigurationManager.AppSettings("DbPassword")))
        c_clsSQL_SES = New clsSQL(strDbServer, "SES", clsFonctions.f_Decode(ConfigurationManager.AppSettings("DbUser")), clsFonctions.f_Decode(ConfigurationManager.AppSettings("DbPassword")))

        ' The same two catalogs are registered with clsGCN_CN and clsGCN_SES as full connection
        ' strings, each capped at 200 pooled connections.
        clsGCN_CN.GCN_AffecterInformationsConnexion("Data source=" & strDbServer & ";Initial Catalog=Dalrimex;User ID=" & clsFonctions.f_Decode(ConfigurationManager.AppSettings("DbUser")) & ";password=" & clsFonctions.f_Decode(ConfigurationManager.AppSettings("DbPassword")) & ";max pool size=200;", clsGCN_CN.GCN_TypeConnexion.Sql)
        clsGCN_SES.GCN_AffecterInformationsConnexion("Data source=" & strDbServer & ";Initial Catalog=SES;User ID=" & clsFonctions.f_Decode(ConfigurationManager.AppSettings("DbUser")) & ";password=" & clsFonctions.f_Decode(ConfigurationManager.AppSettings("DbPassword")) & ";max pool size=200;", clsGCN_SES.GCN_TypeConnexion.Sql)

    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Se déclenche lorsque la session est démarrée

        Session.Add(cSESInfo, New clsSessionSES())
        ' The report folder is mapped once per session, so pages read it from session instead of
        ' calling MapPath on every request.
        Session.Add(PATH_REPORT, GetPath_Report_In_Session())

    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Se déclenche au début de chaque demande
    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' Se déclenche lorsqu'une erreur se produit
        Dim objErreur As Exception
        objErreur = Server.GetLastError

        ' Only unhandled page exceptions that carry an inner exception are transferred; any other
        ' error falls through to the default ASP.NET handling.
        If TypeOf objErreur Is HttpUnhandledException Then
            If objErreur.InnerException IsNot Nothing Then
                objErreur = New Exception(objErreur.InnerException.Message)
                Server.Transfer("~/Errors/error.aspx?handler=Application%20%3A%20" & Request.Url.AbsolutePath, True)
            End If
        End If
    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Se déclenche lorsque la session se termine
    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Se déclenche lorsque l'application se termine
    End Sub

    Private Function GetPath_Report_In_Session() As String
        Dim retVal As String = System.Web.HttpContext.Current.Server.MapPath("~")
        retVal = retVal & "\Rapports\"
        ' Removes the doubled separator when MapPath("~") already ends with a backslash, e.g.
        ' "C:\site\" & "\Rapports\" gives "C:\site\\Rapports\" before Replace.
        retVal = retVal.Replace("\\", "\")
        Return retVal

    End Function

    ''' <summary>
    ''' Key names for values kept in Session; only cSESInfo and PATH_REPORT are filled in
    ''' Session_Start.
    ''' </summary>
    Public Const cUSERNAME As String = "USERNAME"
    Public Const cUSERCWP As String = "USERCWP"
    Public Const cSESInfo As String = "SESINFO"
    Public Const cCOURRIEL_BUG As String = "developpement.bug@societe.example"
    Public Const SERVEUR_MAIL_SMTP As String = "ServeurMailSmtp"
    Public Const PATH_REPORT As String = "Path_Report"

End Class
