' Stand-in for Telerik UI for ASP.NET AJAX (Telerik.Web.UI): RadTextBox and RadButton on System.Web's TextBox and Button.
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>A TextBox whose EmptyMessage is shown as the placeholder.</summary>
Public Class RadTextBox
    Inherits TextBox

    Public Property EmptyMessage As String = ""

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        MyBase.AddAttributesToRender(writer)
        If EmptyMessage <> "" Then writer.AddAttribute("placeholder", EmptyMessage)
    End Sub
End Class

Public Class ButtonIcon
    Public Property PrimaryIconCssClass As String = ""
End Class

''' <summary>A submit Button; the skin and the primary icon class are added to its CSS class.</summary>
Public Class RadButton
    Inherits Button

    Private ReadOnly _icon As New ButtonIcon()

    Public Property Skin As String = ""
    Public Property AutoPostBack As Boolean = True

    Public ReadOnly Property Icon As ButtonIcon
        Get
            Return _icon
        End Get
    End Property

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        ' View state is already saved when this runs, so the CssClass swap is not persisted.
        Dim ownClass As String = CssClass
        Dim classes As New List(Of String) From {ownClass, "RadButton"}
        If Skin <> "" Then classes.Add("RadButton_" & Skin)
        classes.Add(_icon.PrimaryIconCssClass)
        CssClass = String.Join(" ", classes.Where(Function(c) Not String.IsNullOrEmpty(c)))
        MyBase.AddAttributesToRender(writer)
        CssClass = ownClass
    End Sub
End Class
