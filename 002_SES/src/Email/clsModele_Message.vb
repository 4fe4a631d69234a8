' Builds a self-contained XHTML error report as one string: a grey banner title, then labelled
' lines for application, employee, source, message, detailed message and trace. All styling comes
' from an embedded style block and inline attributes, so the page needs no external stylesheet or
' images.
Imports System.Text
Namespace Email
Public Class clsModele_Message

	''' <summary>
	''' Each of the six arguments is interpolated into the markup unchanged. A Nothing value
	''' interpolates as an empty string, so its label still appears with nothing after it.
	''' </summary>
	Public Shared Function Erreur(ByVal AppNom As String, ByVal EmployeNom As String, ByVal BugPage As String, _
											ByVal BugMessage As String, ByVal BugMessageDetail As String, ByVal BugTrace As String) As String

		Dim messageString As String = String.Empty
		Dim strHTML As StringBuilder = New StringBuilder

		' HEADER
		strHTML.Append("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">")
		strHTML.Append("<html xmlns=""http://www.w3.org/1999/xhtml"">")
		strHTML.Append("<head>")
		strHTML.Append("<style type=""text/css"">")
		' The myStyle rule gives the outer box its border, rounded corners, padding and font. The
		' -moz- prefix sits beside the standard border-radius for older Gecko browsers.
		strHTML.Append(".myStyle")
		strHTML.Append("{")
		strHTML.Append("background-color: #fff;")
		strHTML.Append("text-align:center; ")
		strHTML.Append("border: #A0A0A0 solid 2px;")
		strHTML.Append("margin-top:25px;")
		strHTML.Append("padding:20px 20px 20px 20px;")
		strHTML.Append("-moz-border-radius: 15px;")
		strHTML.Append("border-radius: 15px;")
		strHTML.Append("background-color:#fff;")
		strHTML.Append("color:#333333; ")
		strHTML.Append("font-family: Arial, Helvetica, sans-serif;")
		strHTML.Append("font-size: 14px;")
		strHTML.Append("}")
		strHTML.Append("li {")
		strHTML.Append("margin-bottom:10px;")
		strHTML.Append("}")
		strHTML.Append("</style>")
		strHTML.Append("</head>")
		strHTML.Append("<body style=""background-color:white;margin:10px 10px 10px 10px;"">")
		strHTML.Append("<div class=""myStyle"">")
		strHTML.Append("<div align=""center"" style=""margin-bottom:30px;background-color:dimgray;padding-left:5px;"">")
		strHTML.Append("<br /><b><font COLOR=white size=4>INFORMATION SUR L'ERREUR</font></b><br /><br /><br />")
		strHTML.Append("</div>")

		'BODY
		strHTML.Append("<div align=""left"">")
		strHTML.Append($"<b><font COLOR=#006400>Application :</font></b> <b>{AppNom}</b><br /><br />")
		strHTML.Append($"<b><font COLOR=#006400>Employé :</font></b> <b>{EmployeNom}</b><br /><br />")
		strHTML.Append($"<b><font COLOR=#006400>Source :</font></b> {BugPage}<br /><br />")
		strHTML.Append($"<b><font COLOR=#006400>Message :</font></b> {BugMessage}<br /><br />")
		strHTML.Append($"<b><font COLOR=#006400>Message detaillé :</font></b> {BugMessageDetail}<br /><br />")
		strHTML.Append($"<b><font COLOR=#006400>Trace :</font></b> {BugTrace}<br />")
		strHTML.Append("</div>")

		' FOOTER 
		strHTML.Append("</div>")
		strHTML.Append("</body>")
		strHTML.Append("</html>")

		messageString = strHTML.ToString()
		Return messageString
	End Function

End Class
End Namespace
