<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRemedies
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.Panel
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.Button5 = New System.Windows.Forms.Button
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown5 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown6 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown7 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown8 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown9 = New System.Windows.Forms.NumericUpDown
        Me.NumericUpDown10 = New System.Windows.Forms.NumericUpDown
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.pnlLeadingRems = New System.Windows.Forms.Panel
        Me.vscLRems = New System.Windows.Forms.VScrollBar
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.VScrollBar3 = New System.Windows.Forms.VScrollBar
        Me.Button1 = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.VScrollBar2 = New System.Windows.Forms.VScrollBar
        Me.pnlByRemedyFreq = New System.Windows.Forms.Panel
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.FLPPoly = New System.Windows.Forms.Panel
        Me.vscPoly = New System.Windows.Forms.VScrollBar
        Me.FLPFreq = New System.Windows.Forms.Panel
        Me.vscFreq = New System.Windows.Forms.VScrollBar
        Me.FLPInfreq = New System.Windows.Forms.Panel
        Me.vscInfreq = New System.Windows.Forms.VScrollBar
        Me.FLPRare = New System.Windows.Forms.Panel
        Me.vscRare = New System.Windows.Forms.VScrollBar
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.Panel8.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlLeadingRems.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.pnlByRemedyFreq.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.FLPPoly.SuspendLayout()
        Me.FLPFreq.SuspendLayout()
        Me.FLPInfreq.SuspendLayout()
        Me.FLPRare.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.GroupBox1)
        Me.Panel8.Controls.Add(Me.Button5)
        Me.Panel8.Controls.Add(Me.CheckBox6)
        Me.Panel8.Controls.Add(Me.Button4)
        Me.Panel8.Controls.Add(Me.Button3)
        Me.Panel8.Controls.Add(Me.Button2)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(1000, 120)
        Me.Panel8.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(275, 60)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(450, 28)
        Me.GroupBox1.TabIndex = 1
        '
        'RadioButton3
        '
        Me.RadioButton3.Dock = System.Windows.Forms.DockStyle.Left
        Me.RadioButton3.Location = New System.Drawing.Point(300, 0)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(150, 26)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Text = "By Remedy Frequency"
        Me.RadioButton3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RadioButton2
        '
        Me.RadioButton2.Dock = System.Windows.Forms.DockStyle.Left
        Me.RadioButton2.Location = New System.Drawing.Point(150, 0)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(150, 26)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "By Kingdom"
        Me.RadioButton2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RadioButton1
        '
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Dock = System.Windows.Forms.DockStyle.Left
        Me.RadioButton1.Location = New System.Drawing.Point(0, 0)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(150, 26)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Leading Remedies"
        Me.RadioButton1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.Location = New System.Drawing.Point(237, 58)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(32, 32)
        Me.Button5.TabIndex = 2
        Me.Button5.Text = "Find"
        '
        'CheckBox6
        '
        Me.CheckBox6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBox6.Appearance = System.Windows.Forms.Appearance.Button
        Me.CheckBox6.Location = New System.Drawing.Point(8, 74)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(150, 40)
        Me.CheckBox6.TabIndex = 3
        Me.CheckBox6.Text = "Miasms are on" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Click to deactivate"
        Me.CheckBox6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button4
        '
        Me.Button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button4.Location = New System.Drawing.Point(755, 86)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 28)
        Me.Button4.TabIndex = 4
        Me.Button4.Text = "Print"
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.Location = New System.Drawing.Point(836, 86)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 28)
        Me.Button3.TabIndex = 5
        Me.Button3.Text = "Help"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(917, 86)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 28)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "Close"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.NumericUpDown1)
        Me.Panel1.Controls.Add(Me.NumericUpDown2)
        Me.Panel1.Controls.Add(Me.NumericUpDown3)
        Me.Panel1.Controls.Add(Me.NumericUpDown4)
        Me.Panel1.Controls.Add(Me.NumericUpDown5)
        Me.Panel1.Controls.Add(Me.NumericUpDown6)
        Me.Panel1.Controls.Add(Me.NumericUpDown7)
        Me.Panel1.Controls.Add(Me.NumericUpDown8)
        Me.Panel1.Controls.Add(Me.NumericUpDown9)
        Me.Panel1.Controls.Add(Me.NumericUpDown10)
        Me.Panel1.Controls.Add(Me.CheckBox1)
        Me.Panel1.Location = New System.Drawing.Point(0, 120)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(300, 60)
        Me.Panel1.TabIndex = 1
        Me.Panel1.Visible = False
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.DecimalPlaces = 1
        Me.NumericUpDown1.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown1.Location = New System.Drawing.Point(0, 0)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(50, 20)
        Me.NumericUpDown1.TabIndex = 0
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.DecimalPlaces = 1
        Me.NumericUpDown2.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown2.Location = New System.Drawing.Point(50, 0)
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(50, 20)
        Me.NumericUpDown2.TabIndex = 1
        '
        'NumericUpDown3
        '
        Me.NumericUpDown3.DecimalPlaces = 1
        Me.NumericUpDown3.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown3.Location = New System.Drawing.Point(100, 0)
        Me.NumericUpDown3.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.NumericUpDown3.Size = New System.Drawing.Size(50, 20)
        Me.NumericUpDown3.TabIndex = 2
        '
        'NumericUpDown4
        '
        Me.NumericUpDown4.DecimalPlaces = 1
        Me.NumericUpDown4.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown4.Location = New System.Drawing.Point(150, 0)
        Me.NumericUpDown4.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.NumericUpDown4.Size = New System.Drawing.Size(50, 20)
        Me.NumericUpDown4.TabIndex = 3
        '
        'NumericUpDown5
        '
        Me.NumericUpDown5.DecimalPlaces = 1
        Me.NumericUpDown5.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown5.Location = New System.Drawing.Point(200, 0)
        Me.NumericUpDown5.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown5.Name = "NumericUpDown5"
        Me.NumericUpDown5.Size = New System.Drawing.Size(50, 20)
        Me.NumericUpDown5.TabIndex = 4
        '
        'NumericUpDown6
        '
        Me.NumericUpDown6.Location = New System.Drawing.Point(250, 0)
        Me.NumericUpDown6.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown6.Name = "NumericUpDown6"
        Me.NumericUpDown6.Size = New System.Drawing.Size(50, 20)
        Me.NumericUpDown6.TabIndex = 5
        '
        'NumericUpDown7
        '
        Me.NumericUpDown7.DecimalPlaces = 1
        Me.NumericUpDown7.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown7.Location = New System.Drawing.Point(0, 20)
        Me.NumericUpDown7.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown7.Name = "NumericUpDown7"
        Me.NumericUpDown7.Size = New System.Drawing.Size(50, 20)
        Me.NumericUpDown7.TabIndex = 6
        '
        'NumericUpDown8
        '
        Me.NumericUpDown8.DecimalPlaces = 1
        Me.NumericUpDown8.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown8.Location = New System.Drawing.Point(50, 20)
        Me.NumericUpDown8.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown8.Name = "NumericUpDown8"
        Me.NumericUpDown8.Size = New System.Drawing.Size(50, 20)
        Me.NumericUpDown8.TabIndex = 7
        '
        'NumericUpDown9
        '
        Me.NumericUpDown9.DecimalPlaces = 1
        Me.NumericUpDown9.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown9.Location = New System.Drawing.Point(100, 20)
        Me.NumericUpDown9.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown9.Name = "NumericUpDown9"
        Me.NumericUpDown9.Size = New System.Drawing.Size(50, 20)
        Me.NumericUpDown9.TabIndex = 8
        '
        'NumericUpDown10
        '
        Me.NumericUpDown10.Location = New System.Drawing.Point(150, 20)
        Me.NumericUpDown10.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown10.Name = "NumericUpDown10"
        Me.NumericUpDown10.Size = New System.Drawing.Size(50, 20)
        Me.NumericUpDown10.TabIndex = 9
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(200, 20)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(100, 20)
        Me.CheckBox1.TabIndex = 10
        Me.CheckBox1.Text = "Include"
        '
        'pnlLeadingRems
        '
        Me.pnlLeadingRems.BackColor = System.Drawing.Color.White
        Me.pnlLeadingRems.Controls.Add(Me.Panel6)
        Me.pnlLeadingRems.Controls.Add(Me.vscLRems)
        Me.pnlLeadingRems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeadingRems.Location = New System.Drawing.Point(0, 120)
        Me.pnlLeadingRems.Name = "pnlLeadingRems"
        Me.pnlLeadingRems.Size = New System.Drawing.Size(1000, 560)
        Me.pnlLeadingRems.TabIndex = 2
        '
        'vscLRems
        '
        Me.vscLRems.Dock = System.Windows.Forms.DockStyle.Right
        Me.vscLRems.LargeChange = 1
        Me.vscLRems.Location = New System.Drawing.Point(983, 0)
        Me.vscLRems.Name = "vscLRems"
        Me.vscLRems.Size = New System.Drawing.Size(17, 560)
        Me.vscLRems.TabIndex = 0
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.Ivory
        Me.Panel6.Controls.Add(Me.VScrollBar3)
        Me.Panel6.Controls.Add(Me.Button1)
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(600, 220)
        Me.Panel6.TabIndex = 1
        Me.Panel6.Visible = False
        '
        'VScrollBar3
        '
        Me.VScrollBar3.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar3.LargeChange = 1
        Me.VScrollBar3.Location = New System.Drawing.Point(583, 0)
        Me.VScrollBar3.Maximum = 30
        Me.VScrollBar3.Name = "VScrollBar3"
        Me.VScrollBar3.Size = New System.Drawing.Size(17, 194)
        Me.VScrollBar3.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(0, 194)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(600, 26)
        Me.Button1.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel5)
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 120)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1000, 560)
        Me.Panel2.TabIndex = 3
        Me.Panel2.Visible = False
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1000, 54)
        Me.Panel3.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.Controls.Add(Me.VScrollBar1)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 54)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1000, 506)
        Me.Panel4.TabIndex = 1
        Me.Panel4.Visible = False
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar1.LargeChange = 1
        Me.VScrollBar1.Location = New System.Drawing.Point(983, 0)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(17, 506)
        Me.VScrollBar1.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.White
        Me.Panel5.Controls.Add(Me.VScrollBar2)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 54)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1000, 506)
        Me.Panel5.TabIndex = 2
        '
        'VScrollBar2
        '
        Me.VScrollBar2.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar2.LargeChange = 1
        Me.VScrollBar2.Location = New System.Drawing.Point(983, 0)
        Me.VScrollBar2.Name = "VScrollBar2"
        Me.VScrollBar2.Size = New System.Drawing.Size(17, 506)
        Me.VScrollBar2.TabIndex = 0
        '
        'pnlByRemedyFreq
        '
        Me.pnlByRemedyFreq.Controls.Add(Me.TableLayoutPanel1)
        Me.pnlByRemedyFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlByRemedyFreq.Location = New System.Drawing.Point(0, 120)
        Me.pnlByRemedyFreq.Name = "pnlByRemedyFreq"
        Me.pnlByRemedyFreq.Size = New System.Drawing.Size(1000, 560)
        Me.pnlByRemedyFreq.TabIndex = 4
        Me.pnlByRemedyFreq.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.FLPPoly, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FLPFreq, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FLPInfreq, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FLPRare, 3, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1000, 560)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'FLPPoly
        '
        Me.FLPPoly.BackColor = System.Drawing.Color.White
        Me.FLPPoly.Controls.Add(Me.vscPoly)
        Me.FLPPoly.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FLPPoly.Location = New System.Drawing.Point(3, 3)
        Me.FLPPoly.Name = "FLPPoly"
        Me.FLPPoly.Size = New System.Drawing.Size(244, 554)
        Me.FLPPoly.TabIndex = 0
        '
        'vscPoly
        '
        Me.vscPoly.Dock = System.Windows.Forms.DockStyle.Right
        Me.vscPoly.LargeChange = 1
        Me.vscPoly.Location = New System.Drawing.Point(227, 0)
        Me.vscPoly.Maximum = 0
        Me.vscPoly.Name = "vscPoly"
        Me.vscPoly.Size = New System.Drawing.Size(17, 554)
        Me.vscPoly.TabIndex = 0
        '
        'FLPFreq
        '
        Me.FLPFreq.BackColor = System.Drawing.Color.White
        Me.FLPFreq.Controls.Add(Me.vscFreq)
        Me.FLPFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FLPFreq.Location = New System.Drawing.Point(253, 3)
        Me.FLPFreq.Name = "FLPFreq"
        Me.FLPFreq.Size = New System.Drawing.Size(244, 554)
        Me.FLPFreq.TabIndex = 1
        '
        'vscFreq
        '
        Me.vscFreq.Dock = System.Windows.Forms.DockStyle.Right
        Me.vscFreq.LargeChange = 1
        Me.vscFreq.Location = New System.Drawing.Point(227, 0)
        Me.vscFreq.Maximum = 0
        Me.vscFreq.Name = "vscFreq"
        Me.vscFreq.Size = New System.Drawing.Size(17, 554)
        Me.vscFreq.TabIndex = 0
        '
        'FLPInfreq
        '
        Me.FLPInfreq.BackColor = System.Drawing.Color.White
        Me.FLPInfreq.Controls.Add(Me.vscInfreq)
        Me.FLPInfreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FLPInfreq.Location = New System.Drawing.Point(503, 3)
        Me.FLPInfreq.Name = "FLPInfreq"
        Me.FLPInfreq.Size = New System.Drawing.Size(244, 554)
        Me.FLPInfreq.TabIndex = 2
        '
        'vscInfreq
        '
        Me.vscInfreq.Dock = System.Windows.Forms.DockStyle.Right
        Me.vscInfreq.LargeChange = 1
        Me.vscInfreq.Location = New System.Drawing.Point(227, 0)
        Me.vscInfreq.Maximum = 0
        Me.vscInfreq.Name = "vscInfreq"
        Me.vscInfreq.Size = New System.Drawing.Size(17, 554)
        Me.vscInfreq.TabIndex = 0
        '
        'FLPRare
        '
        Me.FLPRare.BackColor = System.Drawing.Color.White
        Me.FLPRare.Controls.Add(Me.vscRare)
        Me.FLPRare.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FLPRare.Location = New System.Drawing.Point(753, 3)
        Me.FLPRare.Name = "FLPRare"
        Me.FLPRare.Size = New System.Drawing.Size(244, 554)
        Me.FLPRare.TabIndex = 3
        '
        'vscRare
        '
        Me.vscRare.Dock = System.Windows.Forms.DockStyle.Right
        Me.vscRare.LargeChange = 1
        Me.vscRare.Location = New System.Drawing.Point(227, 0)
        Me.vscRare.Maximum = 0
        Me.vscRare.Name = "vscRare"
        Me.vscRare.Size = New System.Drawing.Size(17, 554)
        Me.vscRare.TabIndex = 0
        '
        'Timer1
        '
        Me.Timer1.Interval = 3000
        '
        'PrintDocument1
        '
        Me.PrintDocument1.DocumentName = "Leading Remedies"
        '
        'frmRemedies
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(1000, 680)
        Me.Controls.Add(Me.pnlLeadingRems)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.pnlByRemedyFreq)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel8)
        Me.MinimumSize = New System.Drawing.Size(640, 280)
        Me.Name = "frmRemedies"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Remedy Analysis"
        Me.Panel8.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlLeadingRems.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.pnlByRemedyFreq.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.FLPPoly.ResumeLayout(False)
        Me.FLPFreq.ResumeLayout(False)
        Me.FLPInfreq.ResumeLayout(False)
        Me.FLPRare.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
End Class
