Partial Friend Class RepertoryForm
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public TooltipHelper As System.Windows.Forms.ToolTip
    Public WithEvents tmrAnim As System.Windows.Forms.Timer
    Public WithEvents lstRemedy As System.Windows.Forms.ListBox
    Public WithEvents lstfamily As System.Windows.Forms.ListBox
    Public WithEvents lstState As System.Windows.Forms.ListBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents pnlPref As System.Windows.Forms.Panel
    Public WithEvents ssFont0 As System.Windows.Forms.Button
    Friend WithEvents DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager
    Friend WithEvents barLeftDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barRightDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barTopDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barBottomDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents picTooltip1 As System.Windows.Forms.PictureBox
    Public WithEvents PicFamilies As System.Windows.Forms.PictureBox
    Public WithEvents picMiasms As System.Windows.Forms.PictureBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents Button3 As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RepertoryForm))
        Me.TooltipHelper = New System.Windows.Forms.ToolTip(Me.components)
        Me.picTooltip1 = New System.Windows.Forms.PictureBox
        Me.tmrAnim = New System.Windows.Forms.Timer(Me.components)
        Me.lstRemedy = New System.Windows.Forms.ListBox
        Me.lstfamily = New System.Windows.Forms.ListBox
        Me.lstState = New System.Windows.Forms.ListBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlPref = New System.Windows.Forms.Panel
        Me.ssFont0 = New System.Windows.Forms.Button
        Me.DotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.barBottomDockSite = New DevComponents.DotNetBar.DockSite
        Me.barLeftDockSite = New DevComponents.DotNetBar.DockSite
        Me.barRightDockSite = New DevComponents.DotNetBar.DockSite
        Me.barTopDockSite = New DevComponents.DotNetBar.DockSite
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.PicFamilies = New System.Windows.Forms.PictureBox
        Me.TabControl2 = New System.Windows.Forms.TabControl
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.picMiasms = New System.Windows.Forms.PictureBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.Button3 = New System.Windows.Forms.Button
        CType(Me.picTooltip1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPref.SuspendLayout()
        CType(Me.PicFamilies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PicFamilies.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.picMiasms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picMiasms.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'picTooltip1
        '
        Me.picTooltip1.BackColor = System.Drawing.SystemColors.Info
        Me.picTooltip1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picTooltip1.Cursor = System.Windows.Forms.Cursors.Default
        Me.picTooltip1.Font = New System.Drawing.Font("ᒪᓛᓒᓊᓕ", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picTooltip1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picTooltip1.Location = New System.Drawing.Point(288, 264)
        Me.picTooltip1.Name = "picTooltip1"
        Me.picTooltip1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picTooltip1.Size = New System.Drawing.Size(135, 144)
        Me.picTooltip1.TabIndex = 3
        Me.picTooltip1.TabStop = False
        Me.picTooltip1.Visible = False
        '
        'tmrAnim
        '
        Me.tmrAnim.Interval = 10
        '
        'lstRemedy
        '
        Me.lstRemedy.BackColor = System.Drawing.Color.White
        Me.lstRemedy.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstRemedy.Font = New System.Drawing.Font("ᒽᓊᓑᓘᓖᓊ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstRemedy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstRemedy.ItemHeight = 14
        Me.lstRemedy.Location = New System.Drawing.Point(288, 64)
        Me.lstRemedy.Name = "lstRemedy"
        Me.lstRemedy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstRemedy.Size = New System.Drawing.Size(134, 200)
        Me.lstRemedy.Sorted = True
        Me.lstRemedy.TabIndex = 2
        '
        'lstfamily
        '
        Me.lstfamily.BackColor = System.Drawing.Color.White
        Me.lstfamily.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstfamily.Font = New System.Drawing.Font("ᒽᓊᓑᓘᓖᓊ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstfamily.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstfamily.IntegralHeight = False
        Me.lstfamily.ItemHeight = 14
        Me.lstfamily.Location = New System.Drawing.Point(432, 24)
        Me.lstfamily.Name = "lstfamily"
        Me.lstfamily.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstfamily.Size = New System.Drawing.Size(134, 372)
        Me.lstfamily.TabIndex = 1
        '
        'lstState
        '
        Me.lstState.BackColor = System.Drawing.Color.White
        Me.lstState.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstState.Font = New System.Drawing.Font("ᒽᓊᓑᓘᓖᓊ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstState.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstState.IntegralHeight = False
        Me.lstState.ItemHeight = 14
        Me.lstState.Location = New System.Drawing.Point(152, 24)
        Me.lstState.Name = "lstState"
        Me.lstState.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstState.Size = New System.Drawing.Size(134, 372)
        Me.lstState.TabIndex = 0
        '
        'Timer1
        '
        Me.Timer1.Interval = 35
        '
        'pnlPref
        '
        Me.pnlPref.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPref.Controls.Add(Me.ssFont0)
        Me.pnlPref.Location = New System.Drawing.Point(592, 408)
        Me.pnlPref.Name = "pnlPref"
        Me.pnlPref.Size = New System.Drawing.Size(128, 48)
        Me.pnlPref.TabIndex = 34
        '
        'ssFont0
        '
        Me.ssFont0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ssFont0.Location = New System.Drawing.Point(8, 8)
        Me.ssFont0.Name = "ssFont0"
        Me.ssFont0.Size = New System.Drawing.Size(107, 24)
        Me.ssFont0.TabIndex = 150
        Me.ssFont0.Tag = "ᒚᒛ"
        Me.ssFont0.Text = "ᒯᓘᓗᓝ"
        '
        'DotNetBarManager1
        '
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlC)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlA)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlV)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlX)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlZ)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Ins)
        Me.DotNetBarManager1.BottomDockSite = Me.barBottomDockSite
        Me.DotNetBarManager1.DefinitionName = "ᓏᓛᓖᒲᓗᓜᓒᓐᓑᓝᒗᒭᓘᓝᒷᓎᓝᒫᓊᓛᒶᓊᓗᓊᓐᓎᓛᒚᒗᓡᓖᓕ"
        Me.DotNetBarManager1.LeftDockSite = Me.barLeftDockSite
        Me.DotNetBarManager1.ParentForm = Me
        Me.DotNetBarManager1.RightDockSite = Me.barRightDockSite
        Me.DotNetBarManager1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.DotNetBarManager1.TopDockSite = Me.barTopDockSite
        '
        'barBottomDockSite
        '
        Me.barBottomDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barBottomDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barBottomDockSite.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barBottomDockSite.Location = New System.Drawing.Point(0, 417)
        Me.barBottomDockSite.Name = "barBottomDockSite"
        Me.barBottomDockSite.Size = New System.Drawing.Size(722, 67)
        Me.barBottomDockSite.TabIndex = 38
        Me.barBottomDockSite.TabStop = False
        '
        'barLeftDockSite
        '
        Me.barLeftDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barLeftDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barLeftDockSite.Dock = System.Windows.Forms.DockStyle.Left
        Me.barLeftDockSite.Location = New System.Drawing.Point(0, 0)
        Me.barLeftDockSite.Name = "barLeftDockSite"
        Me.barLeftDockSite.Size = New System.Drawing.Size(0, 484)
        Me.barLeftDockSite.TabIndex = 35
        Me.barLeftDockSite.TabStop = False
        '
        'barRightDockSite
        '
        Me.barRightDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barRightDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barRightDockSite.Dock = System.Windows.Forms.DockStyle.Right
        Me.barRightDockSite.Location = New System.Drawing.Point(722, 0)
        Me.barRightDockSite.Name = "barRightDockSite"
        Me.barRightDockSite.Size = New System.Drawing.Size(0, 484)
        Me.barRightDockSite.TabIndex = 36
        Me.barRightDockSite.TabStop = False
        '
        'barTopDockSite
        '
        Me.barTopDockSite.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.barTopDockSite.BackgroundImageAlpha = CType(255, Byte)
        Me.barTopDockSite.Dock = System.Windows.Forms.DockStyle.Top
        Me.barTopDockSite.Location = New System.Drawing.Point(0, 0)
        Me.barTopDockSite.Name = "barTopDockSite"
        Me.barTopDockSite.Size = New System.Drawing.Size(722, 0)
        Me.barTopDockSite.TabIndex = 37
        Me.barTopDockSite.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(152, 392)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(134, 18)
        Me.Button1.TabIndex = 39
        Me.Button1.Text = "ᒬᓕᓎᓊᓛ"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(432, 392)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(134, 18)
        Me.Button2.TabIndex = 40
        Me.Button2.Text = "ᒬᓕᓎᓊᓛ"
        '
        'PicFamilies
        '
        Me.PicFamilies.BackColor = System.Drawing.SystemColors.Info
        Me.PicFamilies.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicFamilies.Controls.Add(Me.TabControl2)
        Me.PicFamilies.Cursor = System.Windows.Forms.Cursors.Default
        Me.PicFamilies.Font = New System.Drawing.Font("ᒪᓛᓒᓊᓕ", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PicFamilies.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PicFamilies.Location = New System.Drawing.Point(576, 24)
        Me.PicFamilies.Name = "PicFamilies"
        Me.PicFamilies.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PicFamilies.Size = New System.Drawing.Size(135, 388)
        Me.PicFamilies.TabIndex = 41
        Me.PicFamilies.TabStop = False
        Me.PicFamilies.Visible = False
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage3)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TabControl2.Font = New System.Drawing.Font("ᒽᓊᓑᓘᓖᓊ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl2.Location = New System.Drawing.Point(0, 26)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(133, 360)
        Me.TabControl2.TabIndex = 44
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Panel2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 23)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(125, 333)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "ᒯᓎᓎᓕᓒᓗᓐ"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Info
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(125, 333)
        Me.Panel2.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.ListBox1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 23)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(125, 333)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "ᒻᓎᓖᓎᓍᓒᓎᓜ"
        Me.TabPage4.Visible = False
        '
        'ListBox1
        '
        Me.ListBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox1.ItemHeight = 14
        Me.ListBox1.Location = New System.Drawing.Point(0, 0)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(125, 333)
        Me.ListBox1.TabIndex = 43
        '
        'picMiasms
        '
        Me.picMiasms.BackColor = System.Drawing.SystemColors.Info
        Me.picMiasms.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picMiasms.Controls.Add(Me.TabControl1)
        Me.picMiasms.Cursor = System.Windows.Forms.Cursors.Default
        Me.picMiasms.Font = New System.Drawing.Font("ᒪᓛᓒᓊᓕ", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picMiasms.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picMiasms.Location = New System.Drawing.Point(8, 24)
        Me.picMiasms.Name = "picMiasms"
        Me.picMiasms.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picMiasms.Size = New System.Drawing.Size(135, 388)
        Me.picMiasms.TabIndex = 42
        Me.picMiasms.TabStop = False
        Me.picMiasms.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TabControl1.Font = New System.Drawing.Font("ᒽᓊᓑᓘᓖᓊ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(0, 26)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(133, 360)
        Me.TabControl1.TabIndex = 43
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(125, 333)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "ᒯᓎᓎᓕᓒᓗᓐ"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Info
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(125, 333)
        Me.Panel1.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ListBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(125, 333)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "ᒻᓎᓖᓎᓍᓒᓎᓜ"
        '
        'ListBox2
        '
        Me.ListBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox2.ItemHeight = 14
        Me.ListBox2.Location = New System.Drawing.Point(0, 0)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(125, 333)
        Me.ListBox2.TabIndex = 43
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.BackColor = System.Drawing.Color.Transparent
        Me.Button3.BackgroundImage = CType(resources.GetObject("Button3.BackgroundImage"), System.Drawing.Image)
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button3.Location = New System.Drawing.Point(704, 0)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(17, 17)
        Me.Button3.TabIndex = 57
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button3.UseVisualStyleBackColor = False
        '
        'RepertoryForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(722, 484)
        Me.Controls.Add(Me.barTopDockSite)
        Me.Controls.Add(Me.barBottomDockSite)
        Me.Controls.Add(Me.barLeftDockSite)
        Me.Controls.Add(Me.barRightDockSite)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.pnlPref)
        Me.Controls.Add(Me.picMiasms)
        Me.Controls.Add(Me.PicFamilies)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.picTooltip1)
        Me.Controls.Add(Me.lstRemedy)
        Me.Controls.Add(Me.lstfamily)
        Me.Controls.Add(Me.lstState)
        Me.Controls.Add(Me.Button2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ᒪᓛᓒᓊᓕ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(432, 406)
        Me.Name = "ᓏᓛᓖᒲᓗᓜᓒᓐᓑᓝ"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ᒲᓗᓜᓒᓐᓑᓝᓜ"
        CType(Me.picTooltip1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPref.ResumeLayout(False)
        CType(Me.PicFamilies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PicFamilies.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        CType(Me.picMiasms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picMiasms.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
