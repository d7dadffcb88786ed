' Stand-in for Telerik UI for ASP.NET AJAX (Telerik.Web.UI): RadComboBox, rendered as a drop-down <select>.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Enum RadComboBoxFilter
    None
    Contains
End Enum

Public Class RadComboBoxItem
    Public Sub New()
    End Sub

    Public Sub New(text As String, value As String)
        Me.Text = text
        Me.Value = value
    End Sub

    Public Property Text As String = ""
    Public Property Value As String = ""
End Class

Public Class RadComboBoxItemCollection
    Inherits Collection(Of RadComboBoxItem)
End Class

Public Class RadComboBoxSelectedIndexChangedEventArgs
    Inherits EventArgs

    Public Sub New(text As String, oldText As String, value As String, oldValue As String)
        Me.Text = text
        Me.OldText = oldText
        Me.Value = value
        Me.OldValue = oldValue
    End Sub

    Public ReadOnly Property Text As String
    Public ReadOnly Property OldText As String
    Public ReadOnly Property Value As String
    Public ReadOnly Property OldValue As String
End Class

Public Delegate Sub RadComboBoxSelectedIndexChangedEventHandler(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)

''' <summary>
''' A single-choice drop-down. The chosen value is kept in view state with the items; when nothing was
''' chosen (or the chosen value is gone) the first item is the selection.
''' </summary>
Public Class RadComboBox
    Inherits WebControl
    Implements IPostBackDataHandler

    Private ReadOnly _items As New RadComboBoxItemCollection()
    Private _selectedValue As String
    Private _oldItem As RadComboBoxItem
    Private _postBackScript As String

    Public Event SelectedIndexChanged As RadComboBoxSelectedIndexChangedEventHandler

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Select)
    End Sub

    Public Property AutoPostBack As Boolean
    Public Property CausesValidation As Boolean = True
    Public Property Skin As String = ""
    ''' <summary>
    ''' MaxHeight, DropDownWidth and NoWrap are only stored and never rendered, unlike Telerik's
    ''' combo box, which sizes and wraps its drop-down with them.
    ''' </summary>
    Public Property MaxHeight As Unit
    Public Property DropDownWidth As Unit
    Public Property NoWrap As Boolean
    ''' <summary>
    ''' Filter, AllowCustomText and MarkFirstMatch are only stored. A plain select offers no typing,
    ''' so nothing is filtered, matched or accepted as custom text, as Telerik's combo box does
    ''' while the user types.
    ''' </summary>
    Public Property Filter As RadComboBoxFilter = RadComboBoxFilter.None
    Public Property AllowCustomText As Boolean
    Public Property MarkFirstMatch As Boolean

    Public ReadOnly Property Items As RadComboBoxItemCollection
        Get
            Return _items
        End Get
    End Property

    Public ReadOnly Property SelectedItem As RadComboBoxItem
        Get
            Dim chosen As RadComboBoxItem = _items.FirstOrDefault(Function(i) i.Value = _selectedValue)
            Return If(chosen, _items.FirstOrDefault())
        End Get
    End Property

    Public ReadOnly Property SelectedValue As String
        Get
            Dim item As RadComboBoxItem = SelectedItem
            Return If(item Is Nothing, "", item.Value)
        End Get
    End Property

    ' ---- view state: base state, items as {text, value} pairs, chosen value ----

    Protected Overrides Function SaveViewState() As Object
        Dim itemStates As Object() = _items.Select(Function(i) CObj(New Pair(i.Text, i.Value))).ToArray()
        Return New Triplet(MyBase.SaveViewState(), itemStates, _selectedValue)
    End Function

    Protected Overrides Sub LoadViewState(savedState As Object)
        Dim state As Triplet = DirectCast(savedState, Triplet)
        MyBase.LoadViewState(state.First)
        _items.Clear()
        For Each itemState As Pair In DirectCast(state.Second, Object())
            _items.Add(New RadComboBoxItem(CStr(itemState.First), CStr(itemState.Second)))
        Next
        _selectedValue = CStr(state.Third)
    End Sub

    ' ---- postback data ----

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        If Page Is Nothing Then Return
        If IsEnabled Then Page.RegisterRequiresPostBack(Me)
        _postBackScript = If(AutoPostBack, SelectScript.OnChange(Me, Nothing), Nothing)
    End Sub

    Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim posted As String = postCollection(postDataKey)
        If posted Is Nothing OrElse Not _items.Any(Function(i) i.Value = posted) Then Return False
        _oldItem = SelectedItem
        _selectedValue = posted
        Return SelectedItem IsNot _oldItem
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        Dim item As RadComboBoxItem = SelectedItem
        Dim oldText As String = If(_oldItem Is Nothing, "", _oldItem.Text)
        Dim oldValue As String = If(_oldItem Is Nothing, "", _oldItem.Value)
        RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs(item.Text, oldText, item.Value, oldValue))
    End Sub

    ' ---- rendering ----

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        MyBase.AddAttributesToRender(writer)
        If Not String.IsNullOrEmpty(_postBackScript) Then writer.AddAttribute(HtmlTextWriterAttribute.Onchange, _postBackScript)
    End Sub

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        Dim selected As RadComboBoxItem = SelectedItem
        For Each item As RadComboBoxItem In _items
            writer.WriteBeginTag("option")
            writer.WriteAttribute("value", item.Value, True)
            If item Is selected Then writer.WriteAttribute("selected", "selected")
            writer.Write(HtmlTextWriter.TagRightChar)
            HttpUtility.HtmlEncode(item.Text, writer)
            writer.WriteEndTag("option")
        Next
    End Sub
End Class
