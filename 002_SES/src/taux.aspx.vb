Imports System.Web
Imports System.Web.UI

''' <summary>
''' This page has no logic of its own; its behavior comes from clsPageCYLAVEL.
''' </summary>
Public Class tauxCYLAVEL
    Inherits clsPageCYLAVEL

End Class
