' Stand-in for Telerik UI for ASP.NET AJAX (Telerik.Web.UI): Ajax managers and panels, code block, tab strip and multi-page.
' Full postbacks replace AJAX here: the managers keep their settings and render nothing, the panels are plain divs.
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>Renders nothing; AsyncPostBackTimeout is only kept.</summary>
Public Class RadScriptManager
    Inherits Control

    Public Property AsyncPostBackTimeout As Integer = 90

    Protected Overrides Sub Render(writer As HtmlTextWriter)
    End Sub
End Class

Public Class AjaxUpdatedControl
    Public Property ControlID As String = ""
    Public Property UpdatePanelRenderMode As UpdatePanelRenderMode = UpdatePanelRenderMode.Block
End Class

Public Class AjaxSetting
    Public Property AjaxControlID As String = ""
    Public ReadOnly Property UpdatedControls As New List(Of AjaxUpdatedControl)
End Class

''' <summary>Keeps its AjaxSettings and renders nothing (a WebControl so attributes can be set on it).</summary>
Public Class RadAjaxManager
    Inherits WebControl

    Public ReadOnly Property AjaxSettings As New List(Of AjaxSetting)

    Protected Overrides Sub Render(writer As HtmlTextWriter)
    End Sub
End Class

''' <summary>A plain div.</summary>
Public Class RadAjaxPanel
    Inherits Panel
End Class

''' <summary>A div that stays hidden until the page's script shows it.</summary>
Public Class RadAjaxLoadingPanel
    Inherits Panel

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        MyBase.AddAttributesToRender(writer)
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
    End Sub
End Class

''' <summary>Renders its children, or what its render method delegate writes.</summary>
Public Class RadCodeBlock
    Inherits Control
End Class

Public Enum TabStripOrientation
    HorizontalTop
End Enum

Public Class RadTab
    Inherits Control

    Public Property Text As String = ""
End Class

''' <summary>A div holding a list of the tab captions, the selected one marked; no client-side switching.</summary>
Public Class RadTabStrip
    Inherits WebControl

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Public Property Orientation As TabStripOrientation = TabStripOrientation.HorizontalTop
    Public Property SelectedIndex As Integer = -1
    Public Property MultiPageID As String = ""
    Public Property Skin As String = ""
    Public Property CausesValidation As Boolean = True
    Public ReadOnly Property Tabs As New List(Of RadTab)

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtsUL")
        writer.RenderBeginTag(HtmlTextWriterTag.Ul)
        For i As Integer = 0 To Tabs.Count - 1
            writer.AddAttribute(HtmlTextWriterAttribute.Class, If(i = SelectedIndex, "rtsLI rtsSelected", "rtsLI"))
            writer.RenderBeginTag(HtmlTextWriterTag.Li)
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtsTxt")
            writer.RenderBeginTag(HtmlTextWriterTag.Span)
            writer.WriteEncodedText(Tabs(i).Text)
            writer.RenderEndTag()
            writer.RenderEndTag()
        Next
        writer.RenderEndTag()
    End Sub
End Class

''' <summary>A div that renders its other children and only the selected RadPageView.</summary>
Public Class RadMultiPage
    Inherits WebControl

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Public Property SelectedIndex As Integer = -1

    Protected Overrides Sub RenderChildren(writer As HtmlTextWriter)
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

Public Class RadPageView
    Inherits WebControl

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub
End Class
