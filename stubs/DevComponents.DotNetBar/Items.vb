' Stands in for the DevComponents DotNetBar items (BaseItem, ButtonItem, TextBoxItem, ComboBoxItem).
' Each item shows itself through a WinForms ToolStrip item on the Bar that holds it.
Imports System.ComponentModel

Namespace DevComponents.DotNetBar

    Public Class BaseItem
        Inherits Component

        Friend ReadOnly Part As ToolStripItem
        Friend Bar As Bar
        Friend Shortcut As eShortcut
        Private m_Visible As Boolean = True
        Private m_BeginGroup As Boolean

        Public Event Click As EventHandler

        Protected Sub New(ByVal part As ToolStripItem)
            Me.Part = part
            AddHandler part.Click, AddressOf PartClick
        End Sub

        Private Sub PartClick(ByVal sender As Object, ByVal e As EventArgs)
            RaiseClick()
        End Sub

        ''' <summary>Raises Click, then the ItemClick of the manager that owns the bar.</summary>
        Friend Sub RaiseClick()
            RaiseEvent Click(Me, EventArgs.Empty)
            If Bar IsNot Nothing AndAlso Bar.Owner IsNot Nothing Then Bar.Owner.OnItemClick(Me)
        End Sub

        Public Property Name As String
            Get
                Return Part.Name
            End Get
            Set(ByVal value As String)
                Part.Name = value
            End Set
        End Property

        Public Property Text As String
            Get
                Return Part.Text
            End Get
            Set(ByVal value As String)
                Part.Text = value
            End Set
        End Property

        Public Property Tag As Object

        Public Property Enabled As Boolean
            Get
                Return Part.Enabled
            End Get
            Set(ByVal value As Boolean)
                Part.Enabled = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value
                Part.Available = value
            End Set
        End Property

        ''' <summary>Draws a separator before the item.</summary>
        Public Property BeginGroup As Boolean
            Get
                Return m_BeginGroup
            End Get
            Set(ByVal value As Boolean)
                m_BeginGroup = value
                If Bar IsNot Nothing Then Bar.Rebuild()
            End Set
        End Property

        ''' <summary>
        ''' Only stored; nothing shown draws with it, while the library's items take their look from
        ''' it.
        ''' </summary>
        Public Property Style As eDotNetBarStyle
    End Class

    Public Class ButtonItem
        Inherits BaseItem

        Private m_ButtonStyle As eButtonStyle
        Private m_Image As Image
        Private m_ImageIndex As Integer = -1

        Public Sub New()
            MyBase.New(New ToolStripButton())
        End Sub

        Public Sub New(ByVal sName As String)
            Me.New()
            Name = sName
        End Sub

        Private ReadOnly Property Button As ToolStripButton
            Get
                Return DirectCast(Part, ToolStripButton)
            End Get
        End Property

        Public Property Checked As Boolean
            Get
                Return Button.Checked
            End Get
            Set(ByVal value As Boolean)
                Button.Checked = value
            End Set
        End Property

        Public Property ButtonStyle As eButtonStyle
            Get
                Return m_ButtonStyle
            End Get
            Set(ByVal value As eButtonStyle)
                m_ButtonStyle = value
                UpdateLook()
            End Set
        End Property

        Public Property Image As Image
            Get
                Return m_Image
            End Get
            Set(ByVal value As Image)
                m_Image = value
                UpdateLook()
            End Set
        End Property

        ''' <summary>Index into the manager's Images; kept as set, whatever the list holds.</summary>
        Public Property ImageIndex As Integer
            Get
                Return m_ImageIndex
            End Get
            Set(ByVal value As Integer)
                m_ImageIndex = value
                UpdateLook()
            End Set
        End Property

        ''' <summary>Shows the image (own, else from the owning manager's Images) and text as ButtonStyle asks.</summary>
        Friend Sub UpdateLook()
            Dim img As Image = m_Image
            If img Is Nothing AndAlso m_ImageIndex >= 0 AndAlso Bar IsNot Nothing AndAlso Bar.Owner IsNot Nothing Then
                Dim list As ImageList = Bar.Owner.Images
                If list IsNot Nothing AndAlso m_ImageIndex < list.Images.Count Then img = list.Images(m_ImageIndex)
            End If
            Part.Image = img
            Select Case m_ButtonStyle
                Case eButtonStyle.TextOnlyAlways
                    Part.DisplayStyle = ToolStripItemDisplayStyle.Text
                Case eButtonStyle.ImageAndText
                    Part.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                Case Else
                    Part.DisplayStyle = If(img Is Nothing, ToolStripItemDisplayStyle.Text, ToolStripItemDisplayStyle.Image)
            End Select
        End Sub
    End Class

    ''' <summary>Handler of TextBoxItem.InputTextChanged.</summary>
    Public Delegate Sub InputTextChangedEventHandler(ByVal sender As Object)

    Public Class TextBoxItem
        Inherits BaseItem

        Public Event InputTextChanged As InputTextChangedEventHandler

        Public Sub New()
            MyBase.New(New ToolStripTextBox())
            AddHandler Box.TextChanged, Sub(s, e) RaiseEvent InputTextChanged(Me)
        End Sub

        Private ReadOnly Property Box As TextBox
            Get
                Return DirectCast(Part, ToolStripTextBox).TextBox
            End Get
        End Property

        Public Property ControlText As String
            Get
                Return Box.Text
            End Get
            Set(ByVal value As String)
                Box.Text = value
            End Set
        End Property

        Public Property SelectedText As String
            Get
                Return Box.SelectedText
            End Get
            Set(ByVal value As String)
                Box.SelectedText = value
            End Set
        End Property

        Public Property SelectionStart As Integer
            Get
                Return Box.SelectionStart
            End Get
            Set(ByVal value As Integer)
                Box.SelectionStart = value
            End Set
        End Property

        Public Property SelectionLength As Integer
            Get
                Return Box.SelectionLength
            End Get
            Set(ByVal value As Integer)
                Box.SelectionLength = value
            End Set
        End Property

        Public Property TextBoxWidth As Integer
            Get
                Return Part.Width
            End Get
            Set(ByVal value As Integer)
                Part.AutoSize = False
                Part.Width = value
                Box.MinimumSize = New Size(value, 0)
            End Set
        End Property

        ''' <summary>
        ''' These three are only stored and nothing shown reads them; in the library they govern
        ''' showing the caption and how the item appears in menus.
        ''' </summary>
        Public Property AlwaysShowCaption As Boolean
        Public Property MenuVisibility As eMenuVisibility
        Public Property RecentlyUsed As Boolean
    End Class

    Public Class ComboBoxItem
        Inherits BaseItem

        Public Event TextChanged As EventHandler

        Public Sub New()
            MyBase.New(New ToolStripComboBox())
            AddHandler Box.TextChanged, Sub(s, e) RaiseEvent TextChanged(Me, e)
        End Sub

        Private ReadOnly Property Box As ComboBox
            Get
                Return DirectCast(Part, ToolStripComboBox).ComboBox
            End Get
        End Property

        Public Property ControlText As String
            Get
                Return Box.Text
            End Get
            Set(ByVal value As String)
                Box.Text = value
            End Set
        End Property

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return Box.Items
            End Get
        End Property

        Public Property ItemHeight As Integer
            Get
                Return Box.ItemHeight
            End Get
            Set(ByVal value As Integer)
                Box.ItemHeight = value
            End Set
        End Property
    End Class

End Namespace
