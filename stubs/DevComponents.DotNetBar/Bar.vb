' Stands in for DevComponents.DotNetBar.Bar (a toolbar) and DockSite (the form edge that holds docked bars).
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace DevComponents.DotNetBar

    ''' <summary>A toolbar: its items are shown on a ToolStrip that fills the bar.</summary>
    Public Class Bar
        Inherits Control
        Implements ISupportInitialize

        Friend Owner As DotNetBarManager
        Private ReadOnly m_Strip As New ToolStrip()
        Private ReadOnly m_Items As ItemCollection
        Private m_Shown As Boolean = True
        Private m_Stretch As Boolean
        Private m_DockLine As Integer
        Private m_DockOffset As Integer

        Public Sub New()
            m_Items = New ItemCollection(Me)
            m_Strip.Dock = DockStyle.Fill
            m_Strip.GripStyle = ToolStripGripStyle.Hidden
            Controls.Add(m_Strip)
            Size = m_Strip.PreferredSize
        End Sub

        Public ReadOnly Property Items As ItemCollection
            Get
                Return m_Items
            End Get
        End Property

        Public Function GetItem(ByVal sName As String) As BaseItem
            For Each item As BaseItem In m_Items
                If item.Name = sName Then Return item
            Next
            Return Nothing
        End Function

        ''' <summary>Fills the rest of its dock line.</summary>
        Public Property Stretch As Boolean
            Get
                Return m_Stretch
            End Get
            Set(ByVal value As Boolean)
                m_Stretch = value
                RelayoutSite()
            End Set
        End Property

        ''' <summary>Row (column on a left or right site) of the dock site that holds the bar.</summary>
        Public Property DockLine As Integer
            Get
                Return m_DockLine
            End Get
            Set(ByVal value As Integer)
                m_DockLine = value
                RelayoutSite()
            End Set
        End Property

        ''' <summary>Least distance in pixels from the start of the dock line.</summary>
        Public Property DockOffset As Integer
            Get
                Return m_DockOffset
            End Get
            Set(ByVal value As Integer)
                m_DockOffset = value
                RelayoutSite()
            End Set
        End Property

        ''' <summary>
        ''' BackgroundImageAlpha and Style are only stored here, and no code in this file draws with
        ''' them; the library's bar uses them for its background image and its look.
        ''' </summary>
        Public Property BackgroundImageAlpha As Byte = 255
        Public Property Style As eDotNetBarStyle

        ''' <summary>Visible as last set, whether or not the form is shown yet.</summary>
        Friend ReadOnly Property Shown As Boolean
            Get
                Return m_Shown
            End Get
        End Property

        Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
            m_Shown = value
            MyBase.SetVisibleCore(value)
            RelayoutSite()
        End Sub

        ''' <summary>Stacks the items across (vertically when the bar sits on a left or right site) and refits the bar.</summary>
        Friend Sub Rebuild()
            m_Strip.SuspendLayout()
            m_Strip.Items.Clear()
            m_Strip.ImageList = If(Owner Is Nothing, Nothing, Owner.Images)
            Dim site As DockSite = TryCast(Parent, DockSite)
            m_Strip.LayoutStyle = If(site IsNot Nothing AndAlso site.Vertical, ToolStripLayoutStyle.VerticalStackWithOverflow, ToolStripLayoutStyle.HorizontalStackWithOverflow)
            For Each item As BaseItem In m_Items
                item.Bar = Me
                If item.BeginGroup AndAlso m_Strip.Items.Count > 0 Then m_Strip.Items.Add(New ToolStripSeparator())
                If TypeOf item Is ButtonItem Then DirectCast(item, ButtonItem).UpdateLook()
                m_Strip.Items.Add(item.Part)
            Next
            m_Strip.ResumeLayout()
            RelayoutSite()
        End Sub

        Friend ReadOnly Property PreferredBarSize As Size
            Get
                Return m_Strip.GetPreferredSize(Size.Empty)
            End Get
        End Property

        Private Sub RelayoutSite()
            If Parent IsNot Nothing Then Parent.PerformLayout()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Rebuild()
        End Sub

        Public Class ItemCollection
            Inherits Collection(Of BaseItem)

            Private ReadOnly m_Bar As Bar

            Friend Sub New(ByVal bar As Bar)
                m_Bar = bar
            End Sub

            Public Sub AddRange(ByVal items As BaseItem())
                For Each item As BaseItem In items
                    MyBase.InsertItem(Count, item)
                Next
                m_Bar.Rebuild()
            End Sub

            Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As BaseItem)
                MyBase.InsertItem(index, item)
                m_Bar.Rebuild()
            End Sub

            Protected Overrides Sub RemoveItem(ByVal index As Integer)
                MyBase.RemoveItem(index)
                m_Bar.Rebuild()
            End Sub

            Protected Overrides Sub ClearItems()
                MyBase.ClearItems()
                m_Bar.Rebuild()
            End Sub
        End Class
    End Class

    ''' <summary>Lays its bars out in lines along its edge of the form and takes the thickness they need.</summary>
    Public Class DockSite
        Inherits Control

        Public Property BackgroundImageAlpha As Byte = 255

        Friend ReadOnly Property Vertical As Boolean
            Get
                Return Dock = DockStyle.Left OrElse Dock = DockStyle.Right
            End Get
        End Property

        Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            Dim bars As New List(Of Bar)
            For Each c As Control In Controls
                If TypeOf c Is Bar AndAlso DirectCast(c, Bar).Shown Then bars.Add(DirectCast(c, Bar))
            Next
            Dim across As Integer = 0
            For Each line In bars.OrderBy(Function(b) b.DockOffset).GroupBy(Function(b) b.DockLine).OrderBy(Function(g) g.Key)
                Dim thick As Integer = line.Max(Function(b) If(Vertical, b.PreferredBarSize.Width, b.PreferredBarSize.Height))
                Dim along As Integer = 0
                For Each b As Bar In line
                    along = Math.Max(along, b.DockOffset)
                    ' A bar longer than the room left shows its last items under the strip's overflow button.
                    Dim room As Integer = If(Vertical, Height, Width) - along
                    Dim length As Integer = If(Vertical, b.PreferredBarSize.Height, b.PreferredBarSize.Width)
                    If (b.Stretch OrElse length > room) AndAlso room > 0 Then length = room
                    b.Bounds = If(Vertical, New Rectangle(across, along, thick, length), New Rectangle(along, across, length, thick))
                    along += length
                Next
                across += thick
            Next
            If Vertical Then Width = across Else Height = across
        End Sub
    End Class

End Namespace
