<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTxtControl
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextControl1 As TXTextControl.TextControl
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents ButtonItem1 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem2 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents TextBoxItem1 As DevComponents.DotNetBar.TextBoxItem
    Friend WithEvents ButtonItem3 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ComboBoxItem1 As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem4 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem5 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem6 As DevComponents.Editors.ComboItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTxtControl))
        Dim StringFormat1 As System.Drawing.StringFormat = New System.Drawing.StringFormat
        Dim StringFormat2 As System.Drawing.StringFormat = New System.Drawing.StringFormat
        Dim StringFormat3 As System.Drawing.StringFormat = New System.Drawing.StringFormat
        Dim StringFormat4 As System.Drawing.StringFormat = New System.Drawing.StringFormat
        Dim StringFormat5 As System.Drawing.StringFormat = New System.Drawing.StringFormat
        Dim StringFormat6 As System.Drawing.StringFormat = New System.Drawing.StringFormat
        Me.TextControl1 = New TXTextControl.TextControl
        Me.Bar1 = New DevComponents.DotNetBar.Bar
        Me.ButtonItem1 = New DevComponents.DotNetBar.ButtonItem
        Me.ComboBoxItem1 = New DevComponents.DotNetBar.ComboBoxItem
        Me.ButtonItem2 = New DevComponents.DotNetBar.ButtonItem
        Me.TextBoxItem1 = New DevComponents.DotNetBar.TextBoxItem
        Me.ButtonItem3 = New DevComponents.DotNetBar.ButtonItem
        Me.ComboItem1 = New DevComponents.Editors.ComboItem
        Me.ComboItem2 = New DevComponents.Editors.ComboItem
        Me.ComboItem3 = New DevComponents.Editors.ComboItem
        Me.ComboItem4 = New DevComponents.Editors.ComboItem
        Me.ComboItem5 = New DevComponents.Editors.ComboItem
        Me.ComboItem6 = New DevComponents.Editors.ComboItem
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextControl1
        '
        Me.TextControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextControl1.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.TextControl1.Location = New System.Drawing.Point(0, 29)
        Me.TextControl1.Name = "TextControl1"
        Me.TextControl1.PageMargins.Bottom = 79
        Me.TextControl1.PageMargins.Left = 79
        Me.TextControl1.PageMargins.Right = 79
        Me.TextControl1.PageMargins.Top = 79
        Me.TextControl1.PageSize = New System.Drawing.Size(1169, 900)
        Me.TextControl1.Size = New System.Drawing.Size(600, 329)
        Me.TextControl1.TabIndex = 2
        Me.TextControl1.ViewMode = TXTextControl.ViewMode.Normal
        '
        'Bar1
        '
        Me.Bar1.BackgroundImageAlpha = CType(255, Byte)
        Me.Bar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem1, Me.ComboBoxItem1, Me.ButtonItem2, Me.TextBoxItem1, Me.ButtonItem3})
        Me.Bar1.Location = New System.Drawing.Point(0, 0)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(600, 29)
        Me.Bar1.Stretch = True
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.Bar1.TabIndex = 3
        Me.Bar1.TabStop = False
        Me.Bar1.Text = "Bar1"
        Me.Bar1.Visible = False
        '
        'ButtonItem1
        '
        Me.ButtonItem1.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem1.Image = CType(resources.GetObject("ButtonItem1.Image"), System.Drawing.Image)
        Me.ButtonItem1.Name = "ButtonItem1"
        Me.ButtonItem1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.ButtonItem1.Text = "Zoom In"
        '
        'ComboBoxItem1
        '
        Me.ComboBoxItem1.ItemHeight = 15
        Me.ComboBoxItem1.Name = "ComboBoxItem1"
        Me.ComboBoxItem1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        '
        'ButtonItem2
        '
        Me.ButtonItem2.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem2.Image = CType(resources.GetObject("ButtonItem2.Image"), System.Drawing.Image)
        Me.ButtonItem2.Name = "ButtonItem2"
        Me.ButtonItem2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.ButtonItem2.Text = "Zoom Out"
        '
        'TextBoxItem1
        '
        Me.TextBoxItem1.AlwaysShowCaption = False
        Me.TextBoxItem1.BeginGroup = True
        Me.TextBoxItem1.ControlText = Nothing
        Me.TextBoxItem1.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.TextBoxItem1.Name = "TextBoxItem1"
        Me.TextBoxItem1.RecentlyUsed = False
        Me.TextBoxItem1.SelectedText = ""
        Me.TextBoxItem1.SelectionLength = 0
        Me.TextBoxItem1.SelectionStart = 0
        Me.TextBoxItem1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.TextBoxItem1.TextBoxWidth = 64
        '
        'ButtonItem3
        '
        Me.ButtonItem3.Name = "ButtonItem3"
        Me.ButtonItem3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.ButtonItem3.Text = "Find"
        '
        'ComboItem1
        '
        Me.ComboItem1.BackColor = System.Drawing.Color.Empty
        Me.ComboItem1.FontName = ""
        Me.ComboItem1.FontSize = 8.0!
        Me.ComboItem1.FontStyle = System.Drawing.FontStyle.Regular
        Me.ComboItem1.ForeColor = System.Drawing.Color.Empty
        Me.ComboItem1.Image = Nothing
        Me.ComboItem1.ImageIndex = -1
        Me.ComboItem1.ImagePosition = System.Windows.Forms.HorizontalAlignment.Left
        Me.ComboItem1.Tag = Nothing
        Me.ComboItem1.Text = "25%"
        Me.ComboItem1.TextAlignment = System.Drawing.StringAlignment.Center
        StringFormat1.Alignment = System.Drawing.StringAlignment.Center
        StringFormat1.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat1.LineAlignment = System.Drawing.StringAlignment.Near
        StringFormat1.Trimming = System.Drawing.StringTrimming.Character
        Me.ComboItem1.TextFormat = StringFormat1
        Me.ComboItem1.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'ComboItem2
        '
        Me.ComboItem2.BackColor = System.Drawing.Color.Empty
        Me.ComboItem2.FontName = ""
        Me.ComboItem2.FontSize = 8.0!
        Me.ComboItem2.FontStyle = System.Drawing.FontStyle.Regular
        Me.ComboItem2.ForeColor = System.Drawing.Color.Empty
        Me.ComboItem2.Image = Nothing
        Me.ComboItem2.ImageIndex = -1
        Me.ComboItem2.ImagePosition = System.Windows.Forms.HorizontalAlignment.Left
        Me.ComboItem2.Tag = Nothing
        Me.ComboItem2.Text = "50%"
        Me.ComboItem2.TextAlignment = System.Drawing.StringAlignment.Center
        StringFormat2.Alignment = System.Drawing.StringAlignment.Center
        StringFormat2.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat2.LineAlignment = System.Drawing.StringAlignment.Near
        StringFormat2.Trimming = System.Drawing.StringTrimming.Character
        Me.ComboItem2.TextFormat = StringFormat2
        Me.ComboItem2.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'ComboItem3
        '
        Me.ComboItem3.BackColor = System.Drawing.Color.Empty
        Me.ComboItem3.FontName = ""
        Me.ComboItem3.FontSize = 8.0!
        Me.ComboItem3.FontStyle = System.Drawing.FontStyle.Regular
        Me.ComboItem3.ForeColor = System.Drawing.Color.Empty
        Me.ComboItem3.Image = Nothing
        Me.ComboItem3.ImageIndex = -1
        Me.ComboItem3.ImagePosition = System.Windows.Forms.HorizontalAlignment.Left
        Me.ComboItem3.Tag = Nothing
        Me.ComboItem3.Text = "75%"
        Me.ComboItem3.TextAlignment = System.Drawing.StringAlignment.Center
        StringFormat3.Alignment = System.Drawing.StringAlignment.Center
        StringFormat3.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat3.LineAlignment = System.Drawing.StringAlignment.Near
        StringFormat3.Trimming = System.Drawing.StringTrimming.Character
        Me.ComboItem3.TextFormat = StringFormat3
        Me.ComboItem3.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'ComboItem4
        '
        Me.ComboItem4.BackColor = System.Drawing.Color.Empty
        Me.ComboItem4.FontName = ""
        Me.ComboItem4.FontSize = 8.0!
        Me.ComboItem4.FontStyle = System.Drawing.FontStyle.Regular
        Me.ComboItem4.ForeColor = System.Drawing.Color.Empty
        Me.ComboItem4.Image = Nothing
        Me.ComboItem4.ImageIndex = -1
        Me.ComboItem4.ImagePosition = System.Windows.Forms.HorizontalAlignment.Left
        Me.ComboItem4.Tag = Nothing
        Me.ComboItem4.Text = "100%"
        Me.ComboItem4.TextAlignment = System.Drawing.StringAlignment.Center
        StringFormat4.Alignment = System.Drawing.StringAlignment.Center
        StringFormat4.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat4.LineAlignment = System.Drawing.StringAlignment.Near
        StringFormat4.Trimming = System.Drawing.StringTrimming.Character
        Me.ComboItem4.TextFormat = StringFormat4
        Me.ComboItem4.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'ComboItem5
        '
        Me.ComboItem5.BackColor = System.Drawing.Color.Empty
        Me.ComboItem5.FontName = ""
        Me.ComboItem5.FontSize = 8.0!
        Me.ComboItem5.FontStyle = System.Drawing.FontStyle.Regular
        Me.ComboItem5.ForeColor = System.Drawing.Color.Empty
        Me.ComboItem5.Image = Nothing
        Me.ComboItem5.ImageIndex = -1
        Me.ComboItem5.ImagePosition = System.Windows.Forms.HorizontalAlignment.Left
        Me.ComboItem5.Tag = Nothing
        Me.ComboItem5.Text = "150%"
        Me.ComboItem5.TextAlignment = System.Drawing.StringAlignment.Center
        StringFormat5.Alignment = System.Drawing.StringAlignment.Center
        StringFormat5.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat5.LineAlignment = System.Drawing.StringAlignment.Near
        StringFormat5.Trimming = System.Drawing.StringTrimming.Character
        Me.ComboItem5.TextFormat = StringFormat5
        Me.ComboItem5.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'ComboItem6
        '
        Me.ComboItem6.BackColor = System.Drawing.Color.Empty
        Me.ComboItem6.FontName = ""
        Me.ComboItem6.FontSize = 8.0!
        Me.ComboItem6.FontStyle = System.Drawing.FontStyle.Regular
        Me.ComboItem6.ForeColor = System.Drawing.Color.Empty
        Me.ComboItem6.Image = Nothing
        Me.ComboItem6.ImageIndex = -1
        Me.ComboItem6.ImagePosition = System.Windows.Forms.HorizontalAlignment.Left
        Me.ComboItem6.Tag = Nothing
        Me.ComboItem6.Text = "200%"
        Me.ComboItem6.TextAlignment = System.Drawing.StringAlignment.Center
        StringFormat6.Alignment = System.Drawing.StringAlignment.Center
        StringFormat6.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        StringFormat6.LineAlignment = System.Drawing.StringAlignment.Near
        StringFormat6.Trimming = System.Drawing.StringTrimming.Character
        Me.ComboItem6.TextFormat = StringFormat6
        Me.ComboItem6.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'frmTxtControl
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(600, 358)
        Me.Controls.Add(Me.TextControl1)
        Me.Controls.Add(Me.Bar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTxtControl"
        Me.Text = "frmTxtControl"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
