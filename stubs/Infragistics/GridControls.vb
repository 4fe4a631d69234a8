' A small working stand-in for the commercial Infragistics Web controls: WebDataGrid and
' WebHierarchicalDataGrid, drawn as plain HTML tables (a checkbox per row for selection, an input per
' editable cell, child rows nested under their parent), their rows kept in view state and the
' user's ticks and edits read back from the post data.

Imports System.Collections.Specialized
Imports System.Data

Namespace Global.Infragistics.Web.UI.GridControls

    Public Enum SelectType
        None
        [Single]
        Multiple
    End Enum

    Public Class GridFieldCaption
        Public Property Text As String = ""
    End Class

    ''' <summary>A column: Key, Hidden, and &lt;Header Text=".." /&gt; (or Header-Text="..").</summary>
    <ParseChildren(True), PersistChildren(False)>
    Public MustInherit Class GridField
        Public Property Key As String = ""
        Public Property Hidden As Boolean

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Header As New GridFieldCaption()
    End Class

    ''' <summary>A data column; Editable cells are inputs whose changes raise RowUpdating.</summary>
    Public Class BoundDataField
        Inherits GridField
        Public Property DataFieldName As String = ""
        Public Property DataFormatString As String = ""
        Public Property Editable As Boolean
    End Class

    ''' <summary>A link per row: String.Format(DataNavigateUrlFormatString, the row's DataNavigateUrlFields).</summary>
    Public Class HyperLinkField
        Inherits GridField
        Public Property Text As String = ""
        Public Property DataNavigateUrlFields As String = ""
        Public Property DataNavigateUrlFormatString As String = ""
        Public Property Target As String = ""
    End Class

    Public Class GridFieldCollection
        Inherits List(Of GridField)
    End Class

    ''' <summary>A child level of the hierarchical grid, matched to a DataSet relation by DataMember (child table name).</summary>
    <ParseChildren(True), PersistChildren(False)>
    Public Class Band
        Public Property Key As String = ""
        Public Property DataMember As String = ""
        Public Property AutoGenerateColumns As Boolean = True

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Columns As New GridFieldCollection()

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Bands As New BandCollection()
    End Class

    Public Class BandCollection
        Inherits List(Of Band)
    End Class

    Public Class Selection
        Public Property RowSelectType As SelectType = SelectType.None
        Public ReadOnly Property SelectedRows As New SelectedRowCollection()
    End Class

    <ParseChildren(True), PersistChildren(False)>
    Public Class GridBehaviors
        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Selection As New Selection()
    End Class

    Public Class SelectedRowCollection
        Inherits List(Of GridRecord)
    End Class

    ''' <summary>A row as posted back: its cells by column key or data field name.</summary>
    Public Class GridRecord
        Friend ReadOnly Index As Integer
        Private ReadOnly _items As GridRecordItemCollection

        Friend Sub New(index As Integer, items As GridRecordItemCollection)
            Me.Index = index
            _items = items
        End Sub

        Public ReadOnly Property Items As GridRecordItemCollection
            Get
                Return _items
            End Get
        End Property
    End Class

    Public Class GridRecordItem
        Friend ReadOnly Key As String
        Private ReadOnly _value As Object
        Private ReadOnly _text As String

        Friend Sub New(key As String, value As Object, text As String)
            Me.Key = key
            _value = value
            _text = text
        End Sub

        Public ReadOnly Property Value As Object
            Get
                Return _value
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return _text
            End Get
        End Property
    End Class

    Public Class GridRecordItemCollection
        Inherits List(Of GridRecordItem)

        Public Function FindItemByKey(key As String) As GridRecordItem
            Return Find(Function(i) String.Equals(i.Key, key, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ''' <summary>The grid (level) a RowUpdating comes from: Level 0 is the top.</summary>
    Public Class ContainerGrid
        Private ReadOnly _level As Integer

        Friend Sub New(level As Integer)
            _level = level
        End Sub

        Public ReadOnly Property Level As Integer
            Get
                Return _level
            End Get
        End Property
    End Class

    Public Class RowUpdatingEventArgs
        Inherits EventArgs
        Friend ReadOnly Level As Integer
        Private ReadOnly _values As IOrderedDictionary

        Friend Sub New(level As Integer, values As IOrderedDictionary)
            Me.Level = level
            _values = values
        End Sub

        ''' <summary>The row's values (edited ones included) by column key and data field name.</summary>
        Public ReadOnly Property Values As IOrderedDictionary
            Get
                Return _values
            End Get
        End Property
    End Class

    ''' <summary>
    ''' What both grids share. DataBind reads DataSource (DataTable, DataView or DataSet: its first
    ''' table, then, in the hierarchical grid, each row's child rows through the table's relations).
    ''' The rows are kept in view state; a postback reads the ticked rows into
    ''' Behaviors.Selection.SelectedRows before Page_Load, and raises RowUpdating once per row with a
    ''' changed editable cell after Page_Load (before the clicked button's Click); a grid bound in
    ''' Page_Load reads its DataSource again after those events, so it shows what they changed.
    ''' </summary>
    <ParseChildren(True), PersistChildren(False)>
    Public MustInherit Class GridBase
        Inherits WebControl
        Implements IPostBackDataHandler

        Private ReadOnly _top As New Band()
        Private _levels As New ArrayList()  ' per level: String() {table name, column names...}
        Private _rows As New ArrayList()    ' per row: Object() {Object() values, ArrayList child rows}
        Private ReadOnly _pending As New List(Of RowUpdatingEventArgs)()
        Private _bound As Boolean

        Public Event RowUpdating As EventHandler(Of RowUpdatingEventArgs)

        Protected MustOverride ReadOnly Property Hierarchical As Boolean

        Public Property DataSource As Object

        Public Property AutoGenerateColumns As Boolean
            Get
                Return _top.AutoGenerateColumns
            End Get
            Set(v As Boolean)
                _top.AutoGenerateColumns = v
            End Set
        End Property

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Columns As GridFieldCollection
            Get
                Return _top.Columns
            End Get
        End Property

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Behaviors As New GridBehaviors()

        Protected ReadOnly Property TopBand As Band
            Get
                Return _top
            End Get
        End Property

        Public Overrides Sub DataBind()
            OnDataBinding(EventArgs.Empty)
            _bound = True
            _levels = New ArrayList()
            _rows = New ArrayList()
            Behaviors.Selection.SelectedRows.Clear()
            Dim t As DataTable = Nothing
            Dim rows As IEnumerable = Nothing
            If TypeOf DataSource Is DataSet Then
                If CType(DataSource, DataSet).Tables.Count > 0 Then t = CType(DataSource, DataSet).Tables(0)
            ElseIf TypeOf DataSource Is DataView Then
                t = CType(DataSource, DataView).Table
                rows = CType(DataSource, DataView)
            ElseIf TypeOf DataSource Is DataTable Then
                t = CType(DataSource, DataTable)
            End If
            If t IsNot Nothing Then _rows = ReadRows(t, If(rows, t.DefaultView), 0, _top)
        End Sub

        Private Function ReadRows(t As DataTable, rows As IEnumerable, level As Integer, band As Band) As ArrayList
            If _levels.Count <= level Then
                Dim f(t.Columns.Count) As String
                f(0) = t.TableName
                For i = 0 To t.Columns.Count - 1
                    f(i + 1) = t.Columns(i).ColumnName
                Next
                _levels.Add(f)
            End If
            Dim rel As DataRelation = Nothing
            Dim child As Band = Nothing
            If Hierarchical Then
                ' Only one child relation per table is followed. It takes the first relation whose
                ' child table matches a band, or else the first relation. The Infragistics
                ' hierarchical grid can instead show a sibling band for each relation of a table.
                For Each dr As DataRelation In t.ChildRelations
                    Dim b As Band = FindBand(band, dr.ChildTable.TableName)
                    If rel Is Nothing OrElse (child Is Nothing AndAlso b IsNot Nothing) Then
                        rel = dr
                        child = b
                    End If
                Next
            End If
            Dim list As New ArrayList()
            For Each o As Object In rows
                Dim r As DataRow = If(TypeOf o Is DataRowView, CType(o, DataRowView).Row, CType(o, DataRow))
                If r.RowState = DataRowState.Deleted OrElse r.RowState = DataRowState.Detached Then Continue For
                Dim v(t.Columns.Count - 1) As Object
                For i = 0 To v.Length - 1
                    v(i) = If(r.IsNull(i), Nothing, r(i))
                Next
                Dim kids As ArrayList = Nothing
                If rel IsNot Nothing Then kids = ReadRows(rel.ChildTable, r.GetChildRows(rel), level + 1, If(child, New Band()))
                list.Add(New Object() {v, kids})
            Next
            Return list
        End Function

        Private Shared Function FindBand(parent As Band, table As String) As Band
            For Each b As Band In parent.Bands
                If String.Equals(b.DataMember, table, StringComparison.OrdinalIgnoreCase) OrElse
                   String.Equals(b.Key, table, StringComparison.OrdinalIgnoreCase) Then Return b
            Next
            If parent.Bands.Count = 1 AndAlso parent.Bands(0).DataMember = "" Then Return parent.Bands(0)
            Return Nothing
        End Function

        Private Function Fields(level As Integer) As String()
            Return CType(_levels(level), String())
        End Function

        ''' <summary>The columns shown at a level: those its band declares, else one per data column.</summary>
        Private Function ColumnsAt(level As Integer) As List(Of GridField)
            Dim b As Band = _top
            For l = 1 To level
                b = If(FindBand(b, Fields(l)(0)), New Band())
            Next
            Dim cols As New List(Of GridField)(b.Columns)
            If cols.Count = 0 AndAlso b.AutoGenerateColumns Then
                Dim f As String() = Fields(level)
                For i = 1 To f.Length - 1
                    cols.Add(New BoundDataField With {.Key = f(i), .DataFieldName = f(i)})
                Next
            End If
            Return cols
        End Function

        Private Shared Function FieldOf(b As BoundDataField) As String
            Return If(b.DataFieldName <> "", b.DataFieldName, b.Key)
        End Function

        Private Shared Function KeyOf(b As BoundDataField) As String
            Return If(b.Key <> "", b.Key, b.DataFieldName)
        End Function

        Private Function FieldIndex(level As Integer, name As String) As Integer
            Dim f As String() = Fields(level)
            For i = 1 To f.Length - 1
                If String.Equals(f(i), name, StringComparison.OrdinalIgnoreCase) Then Return i - 1
            Next
            Return -1
        End Function

        Private Function ValueOf(level As Integer, vals As Object(), name As String) As Object
            Dim i As Integer = FieldIndex(level, name)
            Return If(i < 0, Nothing, vals(i))
        End Function

        Private Shared Function Show(v As Object, fmt As String) As String
            If v Is Nothing Then Return ""
            If fmt <> "" Then Return String.Format(CultureInfo.CurrentCulture, fmt, v)
            Return Convert.ToString(v, CultureInfo.CurrentCulture)
        End Function

        Private Shared Function Raw(v As Object) As String
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Posted text in the type of the cell's former value (comma or point as decimal mark).</summary>
        Private Shared Function FromText(s As String, old As Object) As Object
            s = s.Trim()
            If old Is Nothing OrElse TypeOf old Is String Then Return If(s = "" AndAlso old Is Nothing, Nothing, s)
            If s = "" Then Return Nothing
            Try
                If TypeOf old Is DateTime Then Return DateTime.Parse(s, CultureInfo.CurrentCulture)
                Return Convert.ChangeType(s.Replace(","c, "."c), old.GetType(), CultureInfo.InvariantCulture)
            Catch ex As FormatException
                Return s
            Catch ex As OverflowException
                Return s
            End Try
        End Function

        Private Function EditName(idx As Integer, b As BoundDataField) As String
            Return UniqueID & "$e" & idx & "$" & KeyOf(b)
        End Function

        Private Function Record(idx As Integer, level As Integer, vals As Object(), cols As List(Of GridField)) As GridRecord
            Dim items As New GridRecordItemCollection()
            For Each c As GridField In cols
                Dim b As BoundDataField = TryCast(c, BoundDataField)
                If b Is Nothing Then Continue For
                Dim v As Object = ValueOf(level, vals, FieldOf(b))
                items.Add(New GridRecordItem(KeyOf(b), v, Show(v, b.DataFormatString)))
            Next
            Dim f As String() = Fields(level)
            For i = 1 To f.Length - 1
                items.Add(New GridRecordItem(f(i), vals(i - 1), Show(vals(i - 1), "")))
            Next
            Return New GridRecord(idx, items)
        End Function

#Region "Post data"
        Public Function LoadPostData(postDataKey As String, post As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim picked As New List(Of String)(If(post.GetValues(UniqueID & "$sel"), New String() {}))
            Behaviors.Selection.SelectedRows.Clear()
            _pending.Clear()
            ReadPosted(post, picked, _rows, 0, 0)
            Return _pending.Count > 0
        End Function

        Private Function ReadPosted(post As NameValueCollection, picked As List(Of String), rows As ArrayList, level As Integer, n As Integer) As Integer
            If rows Is Nothing OrElse level >= _levels.Count Then Return n
            Dim f As String() = Fields(level)
            Dim cols As List(Of GridField) = ColumnsAt(level)
            For Each row As Object() In rows
                Dim idx As Integer = n
                n += 1
                Dim vals As Object() = CType(row(0), Object())
                If picked.Contains(idx.ToString(CultureInfo.InvariantCulture)) Then
                    Behaviors.Selection.SelectedRows.Add(Record(idx, level, vals, cols))
                End If
                Dim changed As Boolean = False
                Dim nv As Object() = CType(vals.Clone(), Object())
                For Each c As GridField In cols
                    Dim b As BoundDataField = TryCast(c, BoundDataField)
                    If b Is Nothing OrElse Not b.Editable OrElse b.Hidden Then Continue For
                    Dim i As Integer = FieldIndex(level, FieldOf(b))
                    Dim s As String = post(EditName(idx, b))
                    If i < 0 OrElse s Is Nothing OrElse s = Raw(vals(i)) Then Continue For
                    nv(i) = FromText(s, vals(i))
                    changed = True
                Next
                If changed Then
                    row(0) = nv
                    Dim d As New OrderedDictionary(StringComparer.OrdinalIgnoreCase)
                    For Each c As GridField In cols
                        If TypeOf c Is BoundDataField Then d(KeyOf(CType(c, BoundDataField))) = ValueOf(level, nv, FieldOf(CType(c, BoundDataField)))
                    Next
                    For i = 1 To f.Length - 1
                        If Not d.Contains(f(i)) Then d(f(i)) = nv(i - 1)
                    Next
                    _pending.Add(New RowUpdatingEventArgs(level, d))
                End If
                n = ReadPosted(post, picked, TryCast(row(1), ArrayList), level + 1, n)
            Next
            Return n
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            For Each a As RowUpdatingEventArgs In _pending.ToArray()
                RaiseEvent RowUpdating(New ContainerGrid(a.Level), a)
            Next
            _pending.Clear()
            ' Bound in Page_Load before the handlers changed the data: read it again.
            If _bound AndAlso DataSource IsNot Nothing Then DataBind()
        End Sub

        Protected Overrides Function SaveViewState() As Object
            Return New Triplet(MyBase.SaveViewState(), _levels, _rows)
        End Function

        Protected Overrides Sub LoadViewState(state As Object)
            Dim t As Triplet = TryCast(state, Triplet)
            If t Is Nothing Then
                MyBase.LoadViewState(state)
                Return
            End If
            MyBase.LoadViewState(t.First)
            _levels = If(TryCast(t.Second, ArrayList), New ArrayList())
            _rows = If(TryCast(t.Third, ArrayList), New ArrayList())
        End Sub
#End Region

#Region "Rendering"
        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub RenderContents(w As HtmlTextWriter)
            w.Write("<input type=""hidden"" name=""" & UniqueID & """ value=""1"" />")
            RenderLevel(w, _rows, 0, 0)
        End Sub

        Private Function RenderLevel(w As HtmlTextWriter, rows As ArrayList, level As Integer, n As Integer) As Integer
            If level >= _levels.Count Then Return n
            Dim cols As List(Of GridField) = ColumnsAt(level)
            Dim sel As SelectType = Behaviors.Selection.RowSelectType
            Dim span As Integer = If(sel = SelectType.None, 0, 1)
            w.Write("<table class=""igg igg-level" & level & """ border=""1"" cellspacing=""0"" cellpadding=""3""><tr>")
            If sel <> SelectType.None Then w.Write("<th></th>")
            For Each c As GridField In cols
                If c.Hidden Then Continue For
                span += 1
                w.Write("<th>" & HttpUtility.HtmlEncode(If(c.Header.Text <> "" OrElse TypeOf c Is HyperLinkField, c.Header.Text, c.Key)) & "</th>")
            Next
            w.Write("</tr>")
            For Each row As Object() In rows
                Dim idx As Integer = n
                n += 1
                Dim vals As Object() = CType(row(0), Object())
                w.Write("<tr>")
                If sel <> SelectType.None Then
                    Dim isOn As Boolean = Behaviors.Selection.SelectedRows.Exists(Function(r) r.Index = idx)
                    w.Write("<td><input type=""" & If(sel = SelectType.Multiple, "checkbox", "radio") & """ name=""" & UniqueID &
                            "$sel"" value=""" & idx & """" & If(isOn, " checked=""checked""", "") & " /></td>")
                End If
                For Each c As GridField In cols
                    If Not c.Hidden Then w.Write("<td>" & CellHtml(c, level, vals, idx) & "</td>")
                Next
                w.Write("</tr>")
                Dim kids As ArrayList = TryCast(row(1), ArrayList)
                If kids IsNot Nothing AndAlso kids.Count > 0 Then
                    w.Write("<tr><td colspan=""" & span & """ style=""padding-left:2em""><details open><summary>" &
                            HttpUtility.HtmlEncode(Fields(level + 1)(0)) & " (" & kids.Count & ")</summary>")
                    n = RenderLevel(w, kids, level + 1, n)
                    w.Write("</details></td></tr>")
                Else
                    n = CountRows(kids, n)
                End If
            Next
            w.Write("</table>")
            Return n
        End Function

        Private Shared Function CountRows(rows As ArrayList, n As Integer) As Integer
            If rows Is Nothing Then Return n
            For Each row As Object() In rows
                n = CountRows(TryCast(row(1), ArrayList), n + 1)
            Next
            Return n
        End Function

        Private Function CellHtml(c As GridField, level As Integer, vals As Object(), idx As Integer) As String
            Dim h As HyperLinkField = TryCast(c, HyperLinkField)
            If h IsNot Nothing Then
                Dim names As String() = h.DataNavigateUrlFields.Split(","c)
                Dim args(names.Length - 1) As Object
                For i = 0 To names.Length - 1
                    args(i) = Uri.EscapeDataString(Raw(ValueOf(level, vals, names(i).Trim())))
                Next
                Dim url As String = String.Format(CultureInfo.InvariantCulture, h.DataNavigateUrlFormatString, args)
                If url.StartsWith("~") Then url = ResolveUrl(url)
                Return "<a href=""" & HttpUtility.HtmlAttributeEncode(url) & """" &
                       If(h.Target <> "", " target=""" & HttpUtility.HtmlAttributeEncode(h.Target) & """", "") & ">" &
                       HttpUtility.HtmlEncode(h.Text) & "</a>"
            End If
            Dim b As BoundDataField = CType(c, BoundDataField)
            Dim v As Object = ValueOf(level, vals, FieldOf(b))
            If b.Editable Then
                Return "<input type=""text"" size=""8"" name=""" & EditName(idx, b) & """ value=""" & HttpUtility.HtmlAttributeEncode(Raw(v)) & """ />"
            End If
            Return HttpUtility.HtmlEncode(Show(v, b.DataFormatString))
        End Function
#End Region

    End Class

    ''' <summary>A flat grid: &lt;ig:WebDataGrid&gt; with &lt;Columns&gt; and &lt;Behaviors&gt;&lt;Selection RowSelectType="Multiple" /&gt;&lt;/Behaviors&gt;.</summary>
    <ParseChildren(True), PersistChildren(False)>
    Public Class WebDataGrid
        Inherits GridBase

        Protected Overrides ReadOnly Property Hierarchical As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    ''' <summary>A grid of a DataSet's related tables: &lt;Columns&gt; for the top, &lt;Bands&gt;&lt;ig:Band DataMember="child table"&gt; below.</summary>
    <ParseChildren(True), PersistChildren(False)>
    Public Class WebHierarchicalDataGrid
        Inherits GridBase

        Protected Overrides ReadOnly Property Hierarchical As Boolean
            Get
                Return True
            End Get
        End Property

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Bands As BandCollection
            Get
                Return TopBand.Bands
            End Get
        End Property
    End Class

End Namespace
