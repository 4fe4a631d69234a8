' Plain data holder for one WBS entry and its parent's id, code and name, with every field
' defaulting to zero or empty.
Imports Microsoft.VisualBasic
Imports System
Namespace SES

    Public Class objWBS
        Public id As Integer = 0
        Public enID As Integer = 0
        Public Code As String = ""
        Public CodeWBS As String = ""
        Public Nom As String = ""

        Public parentID As Integer = 0
        Public ParentCodeWBS As String = ""
        Public ParentNom As String = ""

    End Class

End Namespace
