' Declares the main form's constructor, its disposal and the fields behind its controls and
' editing state. The constructor builds the controls through InitializeComponent. Dispose releases
' the designer's component container only on the explicit disposal path, then always hands off to
' the base Form. The fields fall into two groups: WithEvents control references, which methods
' with Handles clauses use to receive control events, and private flags and helper objects that
' hold editing, sorting and file-handling state between those events.
Imports TXTextControl.DocumentServer
Imports System.Diagnostics.Debug
Imports System.Resources

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' VB runs the field initializers (theToolBarHandler, aExclude, FileHandler1) right after the
    ''' base constructor call, so these objects already exist when InitializeComponent builds the
    ''' controls and wires up their events.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is True, the call came from an explicit Dispose, so it is safe to release
        ' managed objects. On the finalizer path it is False, and other managed objects may
        ' already be collected, so they are left alone.
        If disposing Then
            ' components stays Nothing when no designer component needed a container, so the check
            ' avoids a NullReferenceException on that path.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whatever the value of disposing is, so the base Form always frees its window handle
        ' and child controls.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region " Declaraciones "
    ''' <summary>
    ''' Declaring a control field WithEvents lets any method with a Handles clause for it get its
    ''' events. Assigning a new instance to the field moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents imageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' The DotNetBar manager and the four dock sites below work as a group; the manager places bars
    ''' into whichever of these sites they are docked to.
    ''' </summary>
    Friend WithEvents DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager
    Friend WithEvents barLeftDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barRightDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barTopDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents barBottomDockSite As DevComponents.DotNetBar.DockSite
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_Close As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_Save As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_SaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_PageSetup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_PrintPreview As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_Print As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Undo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Redo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Cut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Copy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Paste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Delete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_SelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Find As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Replace As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Hyperlink As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit_Target As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Normal As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_PageLayout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_HeadersAndFooters As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Toolbar As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_ButtonBar As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_StatusBar As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Ruler As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom_25 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom_50 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom_75 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom_100 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom_150 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom_200 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsert As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsert_File As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsert_Image As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsert_TextFrame As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsert_Hyperlink As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsert_Target As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsert_PageBreak As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_Character As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_Paragraph As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFormat_Tabs As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnuFile_New As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_Exit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile_Open As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The RulerBar, ButtonBar and TextControl fields are TX Text Control types. The TextControl is
    ''' the editing surface, and the bars are helpers that show and change its formatting.
    ''' </summary>
    Friend WithEvents TxRulerBar2 As TXTextControl.RulerBar
    Friend WithEvents TxRulerBar1 As TXTextControl.RulerBar
    Friend WithEvents TxButtonBar1 As TXTextControl.ButtonBar
    Friend WithEvents TextControl1 As TXTextControl.TextControl
    Friend WithEvents mnuView_Zoom_175 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Zoom_125 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVision As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSupport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPaste As System.Windows.Forms.MenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents mnuExclude As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Holds a ColumnHeader reference. It has no initializer, so it is Nothing until code assigns a
    ''' column, and any use must allow for that.
    ''' </summary>
    Private m_SortingColumn As System.Windows.Forms.ColumnHeader
    Private bNoise As Boolean
    ''' <summary>
    ''' Created as soon as the form is constructed. This is a different reference from
    ''' m_ToolbarHandler, which has no initializer and stays Nothing until assigned, so code that
    ''' uses one does not affect the other.
    ''' </summary>
    Private theToolBarHandler As New ToolbarHandler()
    Private ChangeAllFlag As Boolean
    ''' <summary>
    ''' An untyped ArrayList, so its items are stored as Object and must be cast when read back. It
    ''' is created eagerly, so it is never Nothing, only empty at the start.
    ''' </summary>
    Private aExclude As New ArrayList()
    Private bEdited As Boolean 'bEdited is to check if the user has edited the document
    Private bchanging As Boolean = False 'bChanging is to avoid the event textchanged when the user tipe but not Remove
    ''' <summary>
    ''' The explicit False matches the Boolean default, so the form starts with this flag off.
    ''' </summary>
    Private bIncludeAll As Boolean = False
    ''' <summary>
    ''' m_MainFormToolbar, m_MainFormButtonBar and m_MainFormStatusBar have no initializers and stay
    ''' Nothing until assigned, so code that reads them must handle that case.
    ''' </summary>
    Private m_MainFormToolbar As DevComponents.DotNetBar.Bar
    Private m_ToolbarHandler As ToolbarHandler
    Private m_MainFormButtonBar As TXTextControl.ButtonBar
    Private m_MainFormStatusBar As TXTextControl.StatusBar

    ''' <summary>
    ''' Starts False, so nothing is loaded at creation unless code sets this flag before it is read.
    ''' </summary>
    Private m_LoadFileOnCreate As Boolean = False

    ''' <summary>
    ''' Nothing until a header or footer is activated, so code that reads it must handle the case
    ''' where none is active.
    ''' </summary>
    Private m_ActiveHeaderFooter As TXTextControl.HeaderFooter

    ''' <summary>
    ''' Constructed with the form, like theToolBarHandler, so file operations can use it without a
    ''' null check.
    ''' </summary>
    Private FileHandler1 As New FileHandler()

#End Region

End Class
