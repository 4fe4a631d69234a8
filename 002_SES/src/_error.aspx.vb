Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


Public Class _error
    Inherits clsPageCYLAVEL

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' General message stored in the markup will be replaced by a message related to the content being displayed
        Dim messageDefaut As String = "Oups! Un problème est survenu sur le site Web."
        Dim lignePersuivre As String = "Essayez de nouveau.  Si cette erreur persiste, svp contactez le support au poste 1000."

        Dim msg404 As String = "Une erreur HTTP s'est produite. Page non trouvée. S'il vous plaît essayer à nouveau."
        Dim msgNonGeree As String = "L'erreur n'a pas été gérée par le code de l'application."

        lblErrorMsg1.Text = messageDefaut
        lblErrorMsg2.Text = lignePersuivre

        Dim lh As LogManager

        Dim handler As String = Request.QueryString("handler")
        If handler Is Nothing Then
            handler = "Page"
        End If

        Dim lastError As Exception = Server.GetLastError()
        Dim msg As String = Request.QueryString("msg")
        If msg = "404" Then
            lastError = New HttpException(404, msg404, lastError)
            lblErrorMsg2.Text = lastError.Message
        End If

        'Au cas ou il n'y aurait pas d'erreur
        If (lastError Is Nothing) Then
            lastError = New Exception(msgNonGeree)
        End If

        ' We'll use the placeholder in the markup to show information about the error, but
        ' only if the user is a local user -- we don't want someone on the internet to gain
        ' information about our internal workings just by causing an error. The labels are
        ' always filled, because the mail to the developers is built from them.
        pnlMain.Visible = Request.IsLocal
        lblExMsg.Text = lastError.Message
        lblExPage.Text = handler

        If (lastError.InnerException IsNot Nothing) Then
            lblExMsgDetail.Text = lastError.GetType().ToString() + "<br/>" + lastError.InnerException.Message
            lbExMsgInnerTrace.Text = lastError.InnerException.StackTrace
        Else
            lblExMsgDetail.Text = lastError.GetType().ToString()
            If (lastError.StackTrace IsNot Nothing) Then
                lbExMsgInnerTrace.Text = lastError.StackTrace.ToString().TrimStart()
            End If
        End If

        ' Log the exception
        ExceptionUtility.LogException(lastError, handler)

        lh = New LogManager("webSES")
        Dim app = "SES"
        Dim sujet = "Bug - SES"

        Try
            If UserCYLAVEL Is Nothing Then
                Email.Courriel.Envoyer(System.Configuration.ConfigurationManager.AppSettings.Item("ServeurMailSmtp"), _
                                       "contact@entreprise.example", _
                                       "developpement.bug@entreprise.example", _
                                       sujet, _
                                       Email.clsModele_Message.Erreur(app, "Non disponible (UserCYLAVEL est invalide)", lblExPage.Text, lblExMsg.Text, lblExMsgDetail.Text, lbExMsgInnerTrace.Text))
            Else
                Email.Courriel.Envoyer(System.Configuration.ConfigurationManager.AppSettings.Item("ServeurMailSmtp"), _
                                       UserCYLAVEL.Courriel, _
                                       "developpement.bug@entreprise.example", _
                                       sujet, _
                                       Email.clsModele_Message.Erreur(app, UserCYLAVEL.FullName, lblExPage.Text, lblExMsg.Text, lblExMsgDetail.Text, lbExMsgInnerTrace.Text))
            End If
        Catch ex As Exception
            ' The same send would fail again, so the mail is not retried; the failure is logged.
            lh.LogErreur(ex)
        End Try

        ' Clear the error from the server
        Server.ClearError()

    End Sub

End Class
