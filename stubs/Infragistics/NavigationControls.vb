' A small working stand-in for the commercial Infragistics Web controls: WebExplorerBar, the menu of
' the master pages, drawn as plain HTML lists (groups with their items, hidden groups left out).

Namespace Global.Infragistics.Web.UI.NavigationControls

    ''' <summary>
    ''' Markup: &lt;ig:WebExplorerBar ID=".." runat="server"&gt;&lt;Groups&gt;
    ''' &lt;ig:ExplorerBarGroup Text=".." NavigateUrl="~/x.aspx"&gt;&lt;Items&gt;
    ''' &lt;ig:ExplorerBarItem Text=".." NavigateUrl="~/y.aspx" /&gt;&lt;/Items&gt;&lt;/ig:ExplorerBarGroup&gt;
    ''' &lt;/Groups&gt;&lt;/ig:WebExplorerBar&gt;. A group with items is a &lt;details&gt;, open when Expanded
    ''' or when one of its items is Selected; the selected group or item is bold.
    ''' </summary>
    <ParseChildren(True), PersistChildren(False)>
    Public Class WebExplorerBar
        Inherits WebControl

        Private ReadOnly _groups As New ExplorerBarGroupCollection()

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Groups As ExplorerBarGroupCollection
            Get
                Return _groups
            End Get
        End Property

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub AddAttributesToRender(w As HtmlTextWriter)
            w.AddAttribute(HtmlTextWriterAttribute.Class, Trim("igeb " & CssClass))
            Dim keep As String = CssClass
            CssClass = ""
            MyBase.AddAttributesToRender(w)
            CssClass = keep
        End Sub

        Protected Overrides Sub RenderContents(w As HtmlTextWriter)
            w.Write("<ul class=""igeb-groups"">")
            For Each g As ExplorerBarGroup In _groups
                If Not g.Visible Then Continue For
                w.Write("<li class=""igeb-group" & If(g.Selected, " igeb-selected", "") & """>")
                If g.Items.Count = 0 Then
                    WriteNode(w, g)
                Else
                    Dim open As Boolean = g.Expanded
                    For Each it As ExplorerBarItem In g.Items
                        If it.Selected Then open = True
                    Next
                    w.Write("<details" & If(open, " open", "") & "><summary>")
                    WriteNode(w, g)
                    w.Write("</summary><ul class=""igeb-items"">")
                    For Each it As ExplorerBarItem In g.Items
                        w.Write("<li class=""igeb-item" & If(it.Selected, " igeb-selected", "") & """>")
                        WriteNode(w, it)
                        w.Write("</li>")
                    Next
                    w.Write("</ul></details>")
                End If
                w.Write("</li>")
            Next
            w.Write("</ul>")
        End Sub

        Private Sub WriteNode(w As HtmlTextWriter, n As ExplorerBarItem)
            Dim text As String = HttpUtility.HtmlEncode(n.Text)
            If n.Selected Then text = "<b>" & text & "</b>"
            If String.IsNullOrEmpty(n.NavigateUrl) Then
                w.Write(text)
            Else
                w.Write("<a href=""" & HttpUtility.HtmlAttributeEncode(ResolveUrl(n.NavigateUrl)) & """" &
                        If(n.Selected, " aria-current=""page""", "") & ">" & text & "</a>")
            End If
        End Sub
    End Class

    ''' <summary>An entry of a group: its text, its target page, whether it is the current one.</summary>
    Public Class ExplorerBarItem
        Public Property Text As String = ""
        Public Property NavigateUrl As String = ""
        Public Property Selected As Boolean
    End Class

    ''' <summary>A group: an entry that can be hidden, expanded, and hold items.</summary>
    <ParseChildren(True), PersistChildren(False)>
    Public Class ExplorerBarGroup
        Inherits ExplorerBarItem

        Private ReadOnly _items As New ExplorerBarItemCollection()

        Public Property Visible As Boolean = True
        Public Property Expanded As Boolean

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Items As ExplorerBarItemCollection
            Get
                Return _items
            End Get
        End Property
    End Class

    Public Class ExplorerBarGroupCollection
        Inherits List(Of ExplorerBarGroup)
    End Class

    Public Class ExplorerBarItemCollection
        Inherits List(Of ExplorerBarItem)
    End Class

End Namespace
