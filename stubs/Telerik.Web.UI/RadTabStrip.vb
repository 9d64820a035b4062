' Stand-in for Telerik's RadTabStrip and RadMultiPage: a row of tabs; clicking one shows the page
' view of the same index in the multi-page named by MultiPageID. The chosen index is posted back in
' a hidden field, so it stays chosen after a postback.
Namespace Telerik.Web.UI

    <ParseChildren(True), PersistChildren(False)>
    Public Class RadTabStrip
        Inherits WebControl
        Implements IPostBackDataHandler

        Private Const SelectScript As String =
            "function RadTabStrip_Select(id, multiPageId, index) {" &
            " document.getElementById(id + '_SelectedIndex').value = index;" &
            " var tabs = document.getElementById(id).getElementsByTagName('li');" &
            " for (var i = 0; i < tabs.length; i++) tabs[i].style.fontWeight = i == index ? 'bold' : 'normal';" &
            " var multiPage = document.getElementById(multiPageId);" &
            " var views = multiPage ? multiPage.querySelectorAll('.rmpView') : [];" &
            " for (var i = 0; i < views.length; i++) views[i].style.display = i == index ? 'block' : 'none';" &
            " return false; }"

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public Property Tabs As New List(Of RadTab)
        Public Property MultiPageID As String = ""
        Public Property SelectedIndex As Integer

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Private ReadOnly Property MultiPage As RadMultiPage
            Get
                Return TryCast(NamingContainer.FindControl(MultiPageID), RadMultiPage)
            End Get
        End Property

        Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Integer.TryParse(postCollection(postDataKey), SelectedIndex)
            Return False
        End Function

        ''' <summary>
        ''' The body is empty here, so a tab change raises no server event; Telerik's RadTabStrip
        ''' raises TabClick on a postback when AutoPostBack is set.
        ''' </summary>
        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            If MultiPage IsNot Nothing Then MultiPage.SelectedIndex = SelectedIndex
            Page.ClientScript.RegisterClientScriptBlock(GetType(RadTabStrip), "Select", SelectScript, True)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden")
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_SelectedIndex")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            writer.AddAttribute(HtmlTextWriterAttribute.Value, SelectedIndex.ToString())
            writer.RenderBeginTag(HtmlTextWriterTag.Input)
            writer.RenderEndTag()

            Dim multiPageId As String = If(MultiPage Is Nothing, "", MultiPage.ClientID)
            writer.AddStyleAttribute(HtmlTextWriterStyle.Margin, "0")
            writer.AddStyleAttribute(HtmlTextWriterStyle.Padding, "0")
            writer.RenderBeginTag(HtmlTextWriterTag.Ul)
            For index As Integer = 0 To Tabs.Count - 1
                writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "inline-block")
                writer.AddStyleAttribute(HtmlTextWriterStyle.Padding, "4px 12px")
                writer.AddStyleAttribute(HtmlTextWriterStyle.FontWeight, If(index = SelectedIndex, "bold", "normal"))
                writer.RenderBeginTag(HtmlTextWriterTag.Li)
                writer.AddAttribute(HtmlTextWriterAttribute.Href, "#")
                writer.AddAttribute(HtmlTextWriterAttribute.Onclick, String.Format("return RadTabStrip_Select('{0}', '{1}', {2});", ClientID, multiPageId, index))
                writer.RenderBeginTag(HtmlTextWriterTag.A)
                writer.WriteEncodedText(Tabs(index).Text)
                writer.RenderEndTag()
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
        End Sub

    End Class

    Public Class RadTab
        Public Property Text As String = ""
    End Class

    ''' <summary>Shows the page view at SelectedIndex and hides the others.</summary>
    <ParseChildren(False), PersistChildren(True)>
    Public Class RadMultiPage
        Inherits WebControl

        Public Property SelectedIndex As Integer

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            Dim index As Integer = 0
            For Each child As Control In Controls
                If TypeOf child Is RadPageView Then
                    CType(child, RadPageView).Style(HtmlTextWriterStyle.Display) = If(index = SelectedIndex, "block", "none")
                    index += 1
                End If
                child.RenderControl(writer)
            Next
        End Sub

    End Class

    <ParseChildren(False), PersistChildren(True)>
    Public Class RadPageView
        Inherits WebControl

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
            CssClass = "rmpView"
        End Sub

    End Class

End Namespace
