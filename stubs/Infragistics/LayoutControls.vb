' A small working stand-in for the commercial Infragistics Web controls: WebTab, here only a plain
' container (a div around whatever the markup puts inside it); the pages never call it.

Namespace Global.Infragistics.Web.UI.LayoutControls

    <ParseChildren(False), PersistChildren(True)>
    Public Class WebTab
        Inherits WebControl

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub
    End Class

End Namespace
