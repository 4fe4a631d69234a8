' Appends a plain-text exception report to App_Data/ErrorLog.txt under the web application's root.
' Each LogException call writes one block: a timestamp header, the inner exception's details when
' there is one, the outer exception's details, and a closing blank line that separates entries.
Imports System
Imports System.Diagnostics
Imports System.IO
Imports System.Web

Public NotInheritable Class ExceptionUtility

    ' All methods are static, so this can be private
    Private Sub New()
    End Sub

    Public Shared Sub LogException(ByVal exc As Exception, ByVal source As String)
        ' Get the absolute path to the log file
        Dim logFile As String = "~/App_Data/ErrorLog.txt"
        ' MapPath is reached through HttpContext.Current, so this needs a request in progress.
        ' Outside one, the context is Nothing and this line throws.
        logFile = HttpContext.Current.Server.MapPath(logFile)

        ' Open the log file for append and write the log
        Dim sw As New StreamWriter(logFile, True)
        sw.WriteLine("**** " + DateTime.Now + " ****")
        If exc.InnerException IsNot Nothing Then
            sw.Write("Inner Exception Type: ")
            sw.WriteLine(exc.InnerException.GetType().ToString())
            sw.Write("Inner Exception: ")
            sw.WriteLine(exc.InnerException.Message)
            sw.Write("Inner Source: ")
            sw.WriteLine(exc.InnerException.Source)
            If exc.InnerException.StackTrace IsNot Nothing Then
                sw.WriteLine("Inner Stack Trace: ")
                sw.WriteLine(exc.InnerException.StackTrace)
            End If
        End If
        sw.Write("Exception Type: ")
        sw.WriteLine(exc.[GetType]().ToString())
        sw.WriteLine("Exception: " + exc.Message)
        ' The caller-supplied source is written here, not exc.Source, which is recorded only for
        ' the inner exception.
        sw.WriteLine("Source: " + source)
        If exc.StackTrace IsNot Nothing Then
            sw.WriteLine("Stack Trace: ")
            sw.WriteLine(exc.StackTrace)
        End If
        sw.WriteLine()
        sw.Close()
    End Sub


    Public Shared Sub NotifySystemOps(ByVal exc As Exception)
    End Sub
End Class
