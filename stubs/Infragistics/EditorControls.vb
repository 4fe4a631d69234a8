' A small working stand-in for the commercial Infragistics Web controls: WebDatePicker and
' WebPercentEditor, drawn as plain inputs whose posted text becomes Value on the postback.

Namespace Global.Infragistics.Web.UI.EditorControls

    ''' <summary>An input whose Value (kept in view state) is read back from the post data.</summary>
    Public MustInherit Class EditorBase
        Inherits WebControl
        Implements IPostBackDataHandler

        Protected MustOverride Function Parse(text As String) As Object
        Protected MustOverride Function Format(value As Object) As String
        Protected MustOverride ReadOnly Property InputType As String

        ''' <summary>The value, or Nothing when the input is empty.</summary>
        Public Property Value As Object
            Get
                Return ViewState("Value")
            End Get
            Set(v As Object)
                If v Is Nothing OrElse TypeOf v Is DBNull Then
                    ViewState("Value") = Nothing
                ElseIf TypeOf v Is String Then
                    ViewState("Value") = Parse(CStr(v))
                Else
                    ViewState("Value") = Parse(Format(v))
                End If
            End Set
        End Property

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Input
            End Get
        End Property

        Protected Overrides Sub AddAttributesToRender(w As HtmlTextWriter)
            w.AddAttribute(HtmlTextWriterAttribute.Type, InputType)
            w.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            w.AddAttribute(HtmlTextWriterAttribute.Value, If(Value Is Nothing, "", Format(Value)))
            MyBase.AddAttributesToRender(w)
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim before As Object = Value
            Value = Parse(If(postCollection(postDataKey), ""))
            Return Not Object.Equals(before, Value)
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub
    End Class

    ''' <summary>A date input (yyyy-MM-dd); Value is a Date, or Nothing when empty or unreadable.</summary>
    Public Class WebDatePicker
        Inherits EditorBase

        Protected Overrides ReadOnly Property InputType As String
            Get
                Return "date"
            End Get
        End Property

        Protected Overrides Function Format(value As Object) As String
            Return CDate(value).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End Function

        Protected Overrides Function Parse(text As String) As Object
            Dim d As Date
            text = text.Trim()
            If DateTime.TryParseExact(text, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, d) OrElse
               DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then Return d.Date
            Return Nothing
        End Function
    End Class

    ''' <summary>A number input followed by "%"; Value is a Decimal, or Nothing when empty or unreadable.</summary>
    Public Class WebPercentEditor
        Inherits EditorBase

        Protected Overrides ReadOnly Property InputType As String
            Get
                Return "text"
            End Get
        End Property

        Protected Overrides Function Format(value As Object) As String
            Return Convert.ToDecimal(value, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
        End Function

        Protected Overrides Function Parse(text As String) As Object
            Dim d As Decimal
            text = text.Replace("%", "").Replace(" ", "").Replace(",", ".")
            If Decimal.TryParse(text, NumberStyles.Number, CultureInfo.InvariantCulture, d) Then Return d
            Return Nothing
        End Function

        Protected Overrides Sub Render(w As HtmlTextWriter)
            MyBase.Render(w)
            w.Write("&nbsp;%")
        End Sub
    End Class

End Namespace
