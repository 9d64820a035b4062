' Stand-in for Telerik's RadComboBox: renders its items in order as a drop-down list, and keeps
' them in view state so that they are still there after a postback.
Namespace Telerik.Web.UI

    <ParseChildren(True), PersistChildren(False)>
    Public Class RadComboBox
        Inherits WebControl

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public Property Items As New List(Of RadComboBoxItem)

        Public Sub New()
            ' The stub renders a native select with option elements, whereas Telerik's RadComboBox
            ' renders its own input and drop-down markup driven by client script.
            MyBase.New(HtmlTextWriterTag.Select)
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            For Each item As RadComboBoxItem In Items
                item.Render(writer, Me)
            Next
        End Sub

        Protected Overrides Function SaveViewState() As Object
            Dim values As New List(Of String)
            For Each item As RadComboBoxItem In Items
                values.AddRange({item.Text, item.Value, item.ImageUrl, item.Font.Italic.ToString()})
            Next
            Return New Pair(MyBase.SaveViewState(), values.ToArray())
        End Function

        Protected Overrides Sub LoadViewState(savedState As Object)
            Dim state As Pair = CType(savedState, Pair)
            MyBase.LoadViewState(state.First)
            Dim values As String() = CType(state.Second, String())
            Items.Clear()
            For index As Integer = 0 To values.Length - 1 Step 4
                Dim item As New RadComboBoxItem With {.Text = values(index), .Value = values(index + 1), .ImageUrl = values(index + 2)}
                If CBool(values(index + 3)) Then item.Font.Italic = True
                Items.Add(item)
            Next
        End Sub

    End Class

    Public Class RadComboBoxItem
        Private ReadOnly _style As New Style

        Public Property Text As String = ""
        Public Property Value As String = ""
        Public Property ImageUrl As String = ""

        Public ReadOnly Property Font As FontInfo
            Get
                Return _style.Font
            End Get
        End Property

        Friend Sub Render(writer As HtmlTextWriter, owner As Control)
            writer.AddAttribute(HtmlTextWriterAttribute.Value, Value)
            _style.AddAttributesToRender(writer)
            If ImageUrl <> "" Then writer.AddStyleAttribute(HtmlTextWriterStyle.BackgroundImage, owner.ResolveUrl(ImageUrl))
            writer.RenderBeginTag(HtmlTextWriterTag.Option)
            writer.WriteEncodedText(Text)
            writer.RenderEndTag()
        End Sub

    End Class

End Namespace
