' Stand-in for Telerik.Web.UI, the commercial control suite that no registry here serves: the
' members that the System Settings page uses, rendered as plain HTML. The AJAX settings are kept
' but every postback is a full one. None of the controls is a naming container, so the page's
' inline script finds its controls by their bare ids.
Imports System.Collections.ObjectModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Telerik.Web.UI

    ''' <summary>The page's script manager; it renders the client library that the inline pageLoad relies on.</summary>
    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    Public Class RadAjaxManager
        Inherits WebControl

        Private AlertCount As Integer

        Public ReadOnly Property AjaxSettings As New AjaxSettingsCollection

        ''' <summary>Shows the text in the browser's alert box once the response has loaded; each call is its own alert.</summary>
        Public Sub Alert(text As String)
            AlertCount += 1
            ScriptManager.RegisterStartupScript(Page, GetType(RadAjaxManager), "Alert" & AlertCount, "alert(" & HttpUtility.JavaScriptStringEncode(text, True) & ");", True)
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub

    End Class

    Public Class AjaxSettingsCollection
        Inherits Collection(Of AjaxSetting)
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New AjaxUpdatedControlsCollection
    End Class

    Public Class AjaxUpdatedControlsCollection
        Inherits Collection(Of AjaxUpdatedControl)
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
        Public Property UpdatePanelRenderMode As UpdatePanelRenderMode
    End Class

    ''' <summary>A panel around the content.</summary>
    Public Class RadAjaxPanel
        Inherits Panel
    End Class

    Public Enum TabStripOrientation
        HorizontalTop
    End Enum

    ''' <summary>Shows its tabs as a list, the selected one marked.</summary>
    Public Class RadTabStrip
        Inherits WebControl

        Public Property Orientation As TabStripOrientation
        Public Property SelectedIndex As Integer
        Public Property MultiPageID As String
        Public Property Skin As String
        Public Property CausesValidation As Boolean
        Public ReadOnly Property Tabs As New RadTabCollection

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            writer.RenderBeginTag(HtmlTextWriterTag.Ul)
            For i As Integer = 0 To Tabs.Count - 1
                If i = SelectedIndex Then writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtsSelected")
                writer.RenderBeginTag(HtmlTextWriterTag.Li)
                writer.WriteEncodedText(Tabs(i).Text)
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
        End Sub

    End Class

    Public Class RadTabCollection
        Inherits Collection(Of RadTab)
    End Class

    Public Class RadTab
        Inherits Control
        Public Property Text As String
    End Class

    ''' <summary>Shows its selected page view and the markup around the views.</summary>
    Public Class RadMultiPage
        Inherits WebControl

        Public Property SelectedIndex As Integer

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            Dim viewIndex As Integer = 0
            For Each child As Control In Controls
                If TypeOf child Is RadPageView Then
                    If viewIndex = SelectedIndex Then child.RenderControl(writer)
                    viewIndex += 1
                Else
                    child.RenderControl(writer)
                End If
            Next
        End Sub

    End Class

    ''' <summary>One page of a multi-page; it shows its children.</summary>
    Public Class RadPageView
        Inherits WebControl

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

    End Class

End Namespace
