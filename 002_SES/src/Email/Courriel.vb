' Sends HTML e-mail through an SMTP host and records the outcome of each Send call in the
' SES.SES_Courriel table. Each overload without a display name forwards to its fuller twin with an
' empty name. The full versions build one MailMessage, split the To string and the optional CC
' string through getAdresseListe, add any attachments and then send. logCourrielToDatabase writes
' success, or the exception text, before a failure is rethrown. The message and the client are
' disposed whether or not the send succeeds.
Imports System.Net.Mail.MailMessage
Imports System.Net.Mail.SmtpClient
Imports System.Net.NetworkCredential
Imports System.Net.Mail.Attachment
Imports System.Net.Mail
Namespace Email
Public Class Courriel
	''' <summary>
	''' Passes an empty display name, so the sender appears as the bare address.
	''' </summary>
	Public Shared Sub Envoyer(serverSMTP As String, adrSource As String, adrDestination As String, msgSujet As String, msgBody As String, ParamArray attachements As Attachment())
		Envoyer(serverSMTP, adrSource, "", adrDestination, msgSujet, msgBody, attachements)
	End Sub
	Public Shared Sub Envoyer(serverSMTP As String, adrSource As String, adrSourceNameDisplay As String, adrDestination As String, msgSujet As String, msgBody As String, ParamArray attachements As Attachment())
		' Only Host is set. UseDefaultCredentials False keeps the process's Windows credentials
		' from being sent, and no Credentials are assigned here.
		Dim smtp As New SmtpClient()

		smtp.Host = serverSMTP
		smtp.UseDefaultCredentials = False


		Dim message As New MailMessage()
		' A malformed adrSource throws here, before the Try, so that failure is neither logged nor
		' handled by this method.
		message.From = New MailAddress(adrSource, adrSourceNameDisplay)

        ' Recipients come from getAdresseListe, one To entry per piece. If the list is empty, Send
        ' fails in the Try below, and that failure is logged and rethrown.
        Dim listCourriel As List(Of String) = getAdresseListe(adrDestination)
        Dim i As Integer
        For i = 0 To listCourriel.Count - 1
            message.To.Add(listCourriel(i))
        Next


        message.Subject = msgSujet
        message.Body = msgBody
        message.IsBodyHtml = True
        ' With no attachments the ParamArray is an empty array and the loop is skipped. Disposing
        ' the message at the end also disposes these attachments, so callers cannot reuse them.
        For Each Piece_jointe As Net.Mail.Attachment In attachements

            message.Attachments.Add(Piece_jointe)
        Next

        ' Success is logged only after Send returns. Throw rethrows the original exception once
        ' the failure row is written.
        Try
            smtp.Send(message)
            logCourrielToDatabase(adrSource, adrDestination, "", True, msgSujet, msgBody, "")
        Catch ex As Exception
            logCourrielToDatabase(adrSource, adrDestination, "", False, msgSujet, msgBody, ex.Message)
            Throw
        Finally
            message.Dispose()
            smtp.Dispose()
        End Try

    End Sub

	Public Shared Sub EnvoyerCC(serverSMTP As String, adrSource As String, adrDestination As String, adrCC As String, msgSujet As String, msgBody As String, ParamArray attachements As Attachment())
		EnvoyerCC(serverSMTP, adrSource, "", adrDestination, adrCC, msgSujet, msgBody, attachements)
	End Sub
	Public Shared Sub EnvoyerCC(serverSMTP As String, adrSource As String, adrSourceNameDisplay As String, adrDestination As String, adrCC As String, msgSujet As String, msgBody As String, ParamArray attachements As Attachment())
		Dim smtp As New SmtpClient()
		smtp.Host = serverSMTP
		smtp.UseDefaultCredentials = False


		Dim message As New MailMessage()
		message.From = New MailAddress(adrSource, adrSourceNameDisplay)
        Dim listCourriel As List(Of String) = getAdresseListe(adrDestination)
        Dim i As Integer
        For i = 0 To listCourriel.Count - 1
            message.To.Add(listCourriel(i))
        Next


        ' adrCC must not be Nothing, because Trim is called on it. A blank or all-space value
        ' skips the CC list entirely.
        If adrCC.Trim <> "" Then
            Dim listcouriel_copie As List(Of String) = getAdresseListe(adrCC)
            For i = 0 To listcouriel_copie.Count - 1
                message.CC.Add(listcouriel_copie(i))
            Next
        End If

        message.Subject = msgSujet
        message.Body = msgBody
        message.IsBodyHtml = True
        For Each Piece_jointe As Net.Mail.Attachment In attachements

            message.Attachments.Add(Piece_jointe)
        Next

        Try
            smtp.Send(message)
            logCourrielToDatabase(adrSource, adrDestination, adrCC, True, msgSujet, msgBody, "")
        Catch ex As Exception
            logCourrielToDatabase(adrSource, adrDestination, adrCC, False, msgSujet, msgBody, ex.Message)
            Throw
        Finally
            message.Dispose()
            smtp.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Cuts the string at the first ";" while any remains, and only then at ",". "a;b,c" yields a,
    ''' b and c. "a,b;c" yields "a,b" and "c", because the ";" is found first. Empty input returns
    ''' an empty list, and a Nothing input throws on IndexOf.
    ''' </summary>
    Private Shared Function getAdresseListe(tmp_liste_courriel As String) As List(Of String)
        Dim listCourriel As New List(Of String), position As Integer, str_courriel_copie As String
        Do
            position = tmp_liste_courriel.IndexOf(";")
            If position = -1 Then
                position = tmp_liste_courriel.IndexOf(",")
            End If

            If position <> -1 Then
                str_courriel_copie = tmp_liste_courriel.Substring(0, position)
                tmp_liste_courriel = tmp_liste_courriel.Substring(position + 1)
            Else
                str_courriel_copie = tmp_liste_courriel
            End If
            ' Pieces that are blank, such as after a trailing separator, are dropped. Kept pieces
            ' are not trimmed.
            If str_courriel_copie.Trim <> "" Then listCourriel.Add(str_courriel_copie)
        Loop Until position = -1
        Return listCourriel
    End Function

    Private Shared Sub logCourrielToDatabase(adresseSource As String, adresseDestination As String, adresseCC As String, msgEnvoyer As Boolean, msgSujet As String, msgBody As String, msgErreur As String)
        ' Journal de chaque envoi, réussi ou non, dans le catalogue SES (SES.SES_Courriel). Appelé
        ' entre autres par la page d'erreur : un échec du journal est noté dans ErrorLog.txt et
        ' n'est jamais relancé ; l'échec de l'envoi, lui, est relancé à l'appelant après ce journal.
        Try
            ' Column and parameter lists are in the same order. CreatedDate takes Now from the web
            ' server's clock, not the database's.
            Dim strSQL As String = "INSERT INTO SES.SES_Courriel "
            strSQL &= "(adresseSource, adresseDestination, adresseCC, msgEnvoyer, msgSujet, msgBody, msgErreur, CreatedDate) "
            strSQL &= "VALUES "
            strSQL &= "(@adresseSource, @adresseDestination, @adresseCC, @msgEnvoyer, @msgSujet, @msgBody, @msgErreur, @CreatedDate)"

            ' Une valeur Nothing n'envoie aucun paramètre : DBNull.Value la remplace.
            c_clsSQL_SES.Command_Execute(strSQL,
                                         ParamSQL("@adresseSource", If(CObj(adresseSource), DBNull.Value)),
                                         ParamSQL("@adresseDestination", If(CObj(adresseDestination), DBNull.Value)),
                                         ParamSQL("@adresseCC", If(CObj(adresseCC), DBNull.Value)),
                                         ParamSQL("@msgEnvoyer", msgEnvoyer),
                                         ParamSQL("@msgSujet", If(CObj(msgSujet), DBNull.Value)),
                                         ParamSQL("@msgBody", If(CObj(msgBody), DBNull.Value)),
                                         ParamSQL("@msgErreur", If(CObj(msgErreur), DBNull.Value)),
                                         ParamSQL("@CreatedDate", Now))
        Catch ex As Exception
            Try
                ExceptionUtility.LogException(ex, "Email.Courriel.logCourrielToDatabase")
            Catch
            End Try
        End Try
    End Sub

End Class
End Namespace
