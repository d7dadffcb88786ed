' Stand-in for Telerik UI for ASP.NET AJAX (Telerik.Web.UI): RadListBox and its items, rendered as a <select>.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Enum ListBoxSelectionMode
    [Single]
    Multiple
End Enum

Public Enum RadListBoxSort
    ''' <summary>
    ''' Telerik's RadListBoxSort also has a Descending member, which this stub leaves out.
    ''' </summary>
    None
    Ascending
End Enum

''' <summary>A list box posted back as a plain select; items live in the control's view state.</summary>
Public Class RadListBox
    Inherits WebControl
    Implements IPostBackDataHandler

    Private ReadOnly _items As New RadListBoxItemCollection()
    Private _postBackScript As String

    Public Event SelectedIndexChanged As EventHandler

    Public Sub New()
        ' The stub renders the box as a plain HTML select and takes the selection from the posted
        ' select values, whereas Telerik's RadListBox renders its own div-and-list markup and
        ' keeps its state through client script.
        MyBase.New(HtmlTextWriterTag.Select)
    End Sub

    Public Property SelectionMode As ListBoxSelectionMode = ListBoxSelectionMode.Single
    Public Property Sort As RadListBoxSort = RadListBoxSort.None
    Public Property AutoPostBack As Boolean
    Public Property CausesValidation As Boolean = True
    ''' <summary>
    ''' Stored but never read by this stub, so no skin styling is applied, unlike Telerik, which
    ''' styles the box with the named skin.
    ''' </summary>
    Public Property Skin As String = ""
    Public Property OnClientSelectedIndexChanged As String = ""

    Public ReadOnly Property Items As RadListBoxItemCollection
        Get
            Return _items
        End Get
    End Property

    ''' <summary>The first selected item, or Nothing.</summary>
    Public ReadOnly Property SelectedItem As RadListBoxItem
        Get
            For Each item As RadListBoxItem In _items
                If item.Selected Then Return item
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property SelectedItems As IList(Of RadListBoxItem)
        Get
            Return _items.Where(Function(i) i.Selected).ToList()
        End Get
    End Property

    Public ReadOnly Property SelectedValue As String
        Get
            Dim item As RadListBoxItem = SelectedItem
            Return If(item Is Nothing, "", item.Value)
        End Get
    End Property

    Public Sub ClearSelection()
        For Each item As RadListBoxItem In _items
            item.Selected = False
        Next
    End Sub

    ''' <summary>Stable sort by Text (case-insensitive, ordinal).</summary>
    Public Sub SortItems()
        ' Always sorts ascending by text and ignores the Sort property, whereas Telerik's
        ' SortItems orders the items by the Sort setting.
        Dim sorted As List(Of RadListBoxItem) = _items.OrderBy(Function(i) i.Text, StringComparer.OrdinalIgnoreCase).ToList()
        _items.Clear()
        For Each item As RadListBoxItem In sorted
            _items.Add(item)
        Next
    End Sub

    ' ---- view state: the base state plus one object array per item ----

    Protected Overrides Function SaveViewState() As Object
        Dim itemStates As Object() = _items.Select(Function(i) i.SaveState()).ToArray()
        Return New Pair(MyBase.SaveViewState(), itemStates)
    End Function

    Protected Overrides Sub LoadViewState(savedState As Object)
        Dim state As Pair = DirectCast(savedState, Pair)
        MyBase.LoadViewState(state.First)
        _items.Clear()
        For Each itemState As Object In DirectCast(state.Second, Object())
            _items.Add(RadListBoxItem.FromState(DirectCast(itemState, Object())))
        Next
    End Sub

    ' ---- postback data ----

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        If Page Is Nothing Then Return
        ' An empty list box posts no key at all, so ask for LoadPostData on every postback.
        If IsEnabled Then Page.RegisterRequiresPostBack(Me)
        _postBackScript = If(AutoPostBack, SelectScript.OnChange(Me, OnClientSelectedIndexChanged), Nothing)
    End Sub

    Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim posted As String() = If(postCollection.GetValues(postDataKey), New String() {})
        If SelectionMode = ListBoxSelectionMode.Single Then
            Dim before As RadListBoxItem = SelectedItem
            Dim after As RadListBoxItem = Nothing
            If posted.Length > 0 Then after = _items.FirstOrDefault(Function(i) i.Value = posted(0))
            For Each item As RadListBoxItem In _items
                item.Selected = item Is after
            Next
            Return before IsNot after
        End If
        ' Disabled options are never posted; their state is left as it was.
        Dim changed As Boolean = False
        For Each item As RadListBoxItem In _items
            If Not item.Enabled Then Continue For
            Dim nowSelected As Boolean = posted.Contains(item.Value)
            If nowSelected <> item.Selected Then
                item.Selected = nowSelected
                changed = True
            End If
        Next
        Return changed
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
    End Sub

    ' ---- rendering ----

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        MyBase.AddAttributesToRender(writer)
        writer.AddAttribute(HtmlTextWriterAttribute.Size, "8")
        If SelectionMode = ListBoxSelectionMode.Multiple Then writer.AddAttribute(HtmlTextWriterAttribute.Multiple, "multiple")
        If Not String.IsNullOrEmpty(_postBackScript) Then writer.AddAttribute(HtmlTextWriterAttribute.Onchange, _postBackScript)
    End Sub

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        ' A single select shows only the item SelectedItem reports, so browser and server agree.
        Dim singleSelected As RadListBoxItem = If(SelectionMode = ListBoxSelectionMode.Single, SelectedItem, Nothing)
        For Each item As RadListBoxItem In _items
            Dim isSelected As Boolean = If(SelectionMode = ListBoxSelectionMode.Single, item Is singleSelected, item.Selected)
            item.Render(writer, isSelected)
        Next
    End Sub
End Class

''' <summary>One list box item. Belongs to at most one list box at a time.</summary>
Public Class RadListBoxItem
    Private _attributes As AttributeCollection
    Private _style As Style

    Public Sub New()
    End Sub

    Public Sub New(text As String)
        Me.Text = text
    End Sub

    Public Sub New(text As String, value As String)
        Me.Text = text
        Me.Value = value
    End Sub

    Friend Property Owner As RadListBoxItemCollection

    Public Property Text As String = ""
    Public Property Value As String = ""
    Public Property Selected As Boolean
    Public Property Enabled As Boolean = True
    Public Property ToolTip As String = ""
    ''' <summary>
    ''' Kept through view state but never rendered by this stub, whereas Telerik shows the item's
    ''' image beside its text.
    ''' </summary>
    Public Property ImageUrl As String = ""

    Public ReadOnly Property Attributes As AttributeCollection
        Get
            If _attributes Is Nothing Then _attributes = New AttributeCollection(New StateBag(True))
            Return _attributes
        End Get
    End Property

    Private ReadOnly Property ItemStyle As Style
        Get
            If _style Is Nothing Then _style = New Style()
            Return _style
        End Get
    End Property

    Public Property ForeColor As Color
        Get
            Return ItemStyle.ForeColor
        End Get
        Set(value As Color)
            ItemStyle.ForeColor = value
        End Set
    End Property

    Public Property BackColor As Color
        Get
            Return ItemStyle.BackColor
        End Get
        Set(value As Color)
            ItemStyle.BackColor = value
        End Set
    End Property

    Public Property BorderColor As Color
        Get
            Return ItemStyle.BorderColor
        End Get
        Set(value As Color)
            ItemStyle.BorderColor = value
        End Set
    End Property

    Public ReadOnly Property Font As FontInfo
        Get
            Return ItemStyle.Font
        End Get
    End Property

    ''' <summary>Takes the item out of the list box that holds it.</summary>
    Public Sub Remove()
        If Owner IsNot Nothing Then Owner.Remove(Me)
    End Sub

    ' Written tag by tag so the option text carries no indentation.
    Friend Sub Render(writer As HtmlTextWriter, isSelected As Boolean)
        writer.WriteBeginTag("option")
        writer.WriteAttribute("value", Value, True)
        If isSelected Then writer.WriteAttribute("selected", "selected")
        If Not Enabled Then writer.WriteAttribute("disabled", "disabled")
        If ToolTip <> "" Then writer.WriteAttribute("title", ToolTip, True)
        If _style IsNot Nothing AndAlso Not _style.IsEmpty Then writer.WriteAttribute("style", _style.GetStyleAttributes(Nothing).Value, True)
        writer.Write(HtmlTextWriter.TagRightChar)
        HttpUtility.HtmlEncode(Text, writer)
        writer.WriteEndTag("option")
    End Sub

    ' ---- view state: {Text, Value, Selected, Enabled, ToolTip, ImageUrl, attributes, fore, back, border, italic} ----

    Friend Function SaveState() As Object()
        Dim attrs As New List(Of String)
        If _attributes IsNot Nothing Then
            For Each key As String In _attributes.Keys
                attrs.Add(key)
                attrs.Add(_attributes(key))
            Next
        End If
        Dim s As Style = If(_style, New Style())
        Return New Object() {Text, Value, Selected, Enabled, ToolTip, ImageUrl, attrs.ToArray(),
            SaveColor(s.ForeColor), SaveColor(s.BackColor), SaveColor(s.BorderColor), s.Font.Italic}
    End Function

    Friend Shared Function FromState(state As Object()) As RadListBoxItem
        Dim item As New RadListBoxItem(CStr(state(0)), CStr(state(1)))
        item.Selected = CBool(state(2))
        item.Enabled = CBool(state(3))
        item.ToolTip = CStr(state(4))
        item.ImageUrl = CStr(state(5))
        Dim attrs As String() = DirectCast(state(6), String())
        For i As Integer = 0 To attrs.Length - 2 Step 2
            item.Attributes(attrs(i)) = attrs(i + 1)
        Next
        If state(7) IsNot Nothing Then item.ForeColor = LoadColor(state(7))
        If state(8) IsNot Nothing Then item.BackColor = LoadColor(state(8))
        If state(9) IsNot Nothing Then item.BorderColor = LoadColor(state(9))
        If CBool(state(10)) Then item.Font.Italic = True
        Return item
    End Function

    ' Named colours (Transparent, DarkGray) keep their name; others keep their ARGB value.
    Private Shared Function SaveColor(c As Color) As Object
        If c.IsEmpty Then Return Nothing
        If c.IsNamedColor Then Return c.Name
        Return c.ToArgb()
    End Function

    Private Shared Function LoadColor(saved As Object) As Color
        If TypeOf saved Is String Then Return Color.FromName(CStr(saved))
        Return Color.FromArgb(CInt(saved))
    End Function
End Class

''' <summary>Items of one list box. Adding an item held by another box moves it here.</summary>
Public Class RadListBoxItemCollection
    Inherits Collection(Of RadListBoxItem)

    Protected Overrides Sub InsertItem(index As Integer, item As RadListBoxItem)
        If item.Owner Is Me Then
            Dim oldIndex As Integer = IndexOf(item)
            MyBase.RemoveItem(oldIndex)
            If index > oldIndex Then index -= 1
        ElseIf item.Owner IsNot Nothing Then
            item.Owner.Remove(item)
        End If
        item.Owner = Me
        MyBase.InsertItem(index, item)
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        Me(index).Owner = Nothing
        MyBase.RemoveItem(index)
    End Sub

    Protected Overrides Sub ClearItems()
        For Each item As RadListBoxItem In Me
            item.Owner = Nothing
        Next
        MyBase.ClearItems()
    End Sub

    Protected Overrides Sub SetItem(index As Integer, item As RadListBoxItem)
        RemoveItem(index)
        InsertItem(Math.Min(index, Count), item)
    End Sub
End Class

''' <summary>The onchange script of the auto-posting selects.</summary>
Friend Module SelectScript
    ' Calls the client function first, when one is set, then posts back.
    Function OnChange(control As Control, clientFunction As String) As String
        Dim script As String = If(String.IsNullOrEmpty(clientFunction), "", clientFunction & "(this, event); ")
        Return script & control.Page.ClientScript.GetPostBackEventReference(control, "")
    End Function
End Module
