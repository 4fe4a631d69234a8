Imports System.Diagnostics

Public Class LogManager

    'Un log se compose de plusieurs sources.
    'Celui-ci dépend du nom de l'application.

    Private _LogSource As String = ""

    'Constructeur de la classe.
    Public Sub New(ByVal logSrc As String)
        _LogSource = logSrc
    End Sub

    'Ecriture d'un message.
    Public Sub LogInformation(ByVal text As String)
        ' WriteEntry needs the source registered in the event log. Registering a missing source
        ' needs administrative rights, otherwise the call throws.
        EventLog.WriteEntry(_LogSource, text, EventLogEntryType.Information)
    End Sub

    'Warning.
    Public Sub LogWarning(ByVal text As String)
        EventLog.WriteEntry(_LogSource, text, EventLogEntryType.Warning)
    End Sub

    'Erreur Exception.
    Public Sub LogErreur(ByVal except As Exception)
        ' ToString includes the type, message, inner exceptions and stack trace.
        LogErreur(except.ToString)
    End Sub

    'Erreur message.
    Public Sub LogErreur(ByVal text As String)
        EventLog.WriteEntry(_LogSource, text, EventLogEntryType.Error)
    End Sub

End Class
