' Stands in for DevComponents.DotNetBar.DotNetBarManager: it builds the form's bars from the layout file
' named by DefinitionName (in the program's folder), docks them in the dock sites, raises ItemClick for
' a clicked item and clicks the item whose shortcut is pressed when that shortcut is in AutoDispatchShortcuts.
'
' Layout file (XML of this stand-in's own making):
'   <layout>
'     <bar name="bar2" text="..." dock="Top|Bottom|Left|Right" line="0" offset="0" stretch="true">
'       <item name="ButtonItem3" text="New" image="0" style="Default|ImageAndText|TextOnlyAlways"
'             group="true" checked="true" shortcut="F1" />
'     </bar>
'   </layout>
' Every item is a ButtonItem; attributes other than name and text may be left out.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Xml

Namespace DevComponents.DotNetBar

    Public Class DotNetBarManager
        Inherits Component

        Private ReadOnly m_Bars As New BarCollection()
        Private ReadOnly m_Shortcuts As New List(Of eShortcut)
        Private m_ParentForm As Form
        Private m_Loaded As Boolean

        Public Event ItemClick As EventHandler

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property TopDockSite As DockSite
        Public Property BottomDockSite As DockSite
        Public Property LeftDockSite As DockSite
        Public Property RightDockSite As DockSite
        Public Property Images As ImageList
        ''' <summary>
        ''' Only stored; the shown code never passes it on to the bars, while the library's manager
        ''' applies its style to its bars.
        ''' </summary>
        Public Property Style As eDotNetBarStyle

        ''' <summary>File name of the layout, read from the program's folder when the bars are first needed.</summary>
        Public Property DefinitionName As String

        Public ReadOnly Property AutoDispatchShortcuts As List(Of eShortcut)
            Get
                Return m_Shortcuts
            End Get
        End Property

        Public Property ParentForm As Form
            Get
                Return m_ParentForm
            End Get
            Set(ByVal value As Form)
                m_ParentForm = value
                value.KeyPreview = True
                AddHandler value.Load, Sub(s, e) EnsureLoaded()
                AddHandler value.KeyDown, AddressOf ParentKeyDown
            End Set
        End Property

        Public ReadOnly Property Bars As BarCollection
            Get
                EnsureLoaded()
                Return m_Bars
            End Get
        End Property

        Public Function GetItem(ByVal sName As String) As BaseItem
            For Each b As Bar In Bars
                Dim item As BaseItem = b.GetItem(sName)
                If item IsNot Nothing Then Return item
            Next
            Return Nothing
        End Function

        Friend Sub OnItemClick(ByVal item As BaseItem)
            RaiseEvent ItemClick(item, EventArgs.Empty)
        End Sub

        Private Sub ParentKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            Dim key As eShortcut = CType(e.KeyData, eShortcut)
            If Not m_Shortcuts.Contains(key) Then Exit Sub
            For Each b As Bar In Bars
                For Each item As BaseItem In b.Items
                    If item.Shortcut = key AndAlso item.Visible AndAlso item.Enabled Then
                        item.RaiseClick()
                        e.Handled = True
                        Exit Sub
                    End If
                Next
            Next
        End Sub

        Private Sub EnsureLoaded()
            If m_Loaded OrElse String.IsNullOrEmpty(DefinitionName) Then Exit Sub
            m_Loaded = True
            Dim sPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, DefinitionName)
            If Not File.Exists(sPath) Then Exit Sub
            Dim doc As New XmlDocument()
            doc.Load(sPath)
            For Each node As XmlElement In doc.DocumentElement.SelectNodes("bar")
                Dim b As New Bar()
                b.Owner = Me
                b.Name = node.GetAttribute("name")
                b.Text = node.GetAttribute("text")
                b.DockLine = Number(node, "line", 0)
                b.DockOffset = Number(node, "offset", 0)
                b.Stretch = node.GetAttribute("stretch") = "true"
                Dim items As New List(Of BaseItem)
                For Each n As XmlElement In node.SelectNodes("item")
                    Dim item As New ButtonItem(n.GetAttribute("name"))
                    item.Text = n.GetAttribute("text")
                    item.ImageIndex = Number(n, "image", -1)
                    If n.HasAttribute("style") Then item.ButtonStyle = CType([Enum].Parse(GetType(eButtonStyle), n.GetAttribute("style")), eButtonStyle)
                    If n.HasAttribute("shortcut") Then item.Shortcut = CType([Enum].Parse(GetType(eShortcut), n.GetAttribute("shortcut")), eShortcut)
                    item.BeginGroup = n.GetAttribute("group") = "true"
                    item.Checked = n.GetAttribute("checked") = "true"
                    items.Add(item)
                Next
                Dim site As DockSite = SiteFor(node.GetAttribute("dock"))
                If site IsNot Nothing Then site.Controls.Add(b)
                b.Items.AddRange(items.ToArray())
                m_Bars.Add(b)
            Next
        End Sub

        Private Function SiteFor(ByVal sDock As String) As DockSite
            Select Case sDock
                Case "Bottom" : Return BottomDockSite
                Case "Left" : Return LeftDockSite
                Case "Right" : Return RightDockSite
                Case Else : Return TopDockSite
            End Select
        End Function

        Private Shared Function Number(ByVal node As XmlElement, ByVal sName As String, ByVal nDefault As Integer) As Integer
            Return If(node.HasAttribute(sName), Integer.Parse(node.GetAttribute(sName)), nDefault)
        End Function
    End Class

    ''' <summary>The manager's bars, also found by name.</summary>
    Public Class BarCollection
        Inherits Collection(Of Bar)

        Default Public Overloads ReadOnly Property Item(ByVal sName As String) As Bar
            Get
                For Each b As Bar In Me
                    If b.Name = sName Then Return b
                Next
                Return Nothing
            End Get
        End Property
    End Class

End Namespace
