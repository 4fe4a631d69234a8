' Small replacement for the SSO service's client library: the timestamp (ts) format shared by the
' SSO server and the agent.
Imports System.Globalization

Public NotInheritable Class DateConvert
    Public Const Format As String = "yyyy-MM-dd HH:mm:ss"

    Public Shared Function dateToString(ByVal value As DateTime) As String
        Return value.ToString(Format, CultureInfo.InvariantCulture)
    End Function

    Public Shared Function stringToDate(ByVal value As String) As DateTime
        Return DateTime.ParseExact(value, Format, CultureInfo.InvariantCulture)
    End Function
End Class
