Option Strict Off
Option Explicit On
Imports System
Imports System.io
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports VB = Microsoft.VisualBasic
Imports vmgCollection.ListView
Imports System.Int32


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------
    '   Form変数定義
    '------------------------------------------------------
    Dim MainState As String     ' Form 状態
    ''' <summary>
    ''' These position and size values are kept as String, not numbers, so any arithmetic or
    ''' assignment to a Form property relies on the implicit conversion that Option Strict Off
    ''' allows; until they are assigned, they hold Nothing.
    ''' </summary>
    Dim MainX As String         ' Form 位置X
    Dim MainY As String         ' Form 位置Y
    Dim MainHeight As String    ' Form 高さ
    Dim MainWidth As String     ' Form 幅

    ''' <summary>
    ''' Like the form values above, these sizes are strings, and a value that cannot be read as a
    ''' number would only fail when it is converted, not when it is stored.
    ''' </summary>
    Dim TreeWidth As String     ' Tree 幅
    Dim TreeHeight As String    ' Tree 高さ
    Dim ListWidth As String     ' List 幅
    Dim ListHeight As String    ' List 高さ

    ''' <summary>
    ''' The five width fields are numbered 0 to 4, one per column index. Any list view that is given
    ''' more columns than this has no stored width for the extra ones.
    ''' </summary>
    Dim Col0Width As String
    Dim Col1Width As String
    Dim Col2Width As String
    Dim Col3Width As String
    Dim Col4Width As String

    ''' <summary>
    ''' The name, size and style together are the three arguments a Font constructor takes.
    ''' BodyFontSize starts at 0, and a Font cannot be built with a zero size, so it must be
    ''' assigned before it is used that way.
    ''' </summary>
    Dim BodyFontName As String
    Dim BodyFontSize As Single
    Dim BodyFontStyle As FontStyle

    ''' <summary>
    ''' This holds Nothing until it is assigned.
    ''' </summary>
    Dim prgVersion As String

    ''' <summary>
    ''' This is declared with the ListViewItemComparer type and starts as Nothing. A list view does
    ''' not sort through it until it is assigned to that view's ListViewItemSorter property.
    ''' </summary>
    Private listViewItemSorter As ListViewItemComparer

    ''' <summary>
    ''' This is a reference to a TreeNode and starts as Nothing, so reads must check for that before
    ''' using the node's members.
    ''' </summary>
    Dim Savetarget As TreeNode

    ''' <summary>
    ''' This is an Integer and starts at 0, which is also a valid list index, so 0 cannot be used to
    ''' mean "nothing saved".
    ''' </summary>
    Dim SaveItem As Integer

    '   Treeノードドロップ処理用
    Dim DropFlg As Integer
    ''' <summary>
    ''' Both DropFlg and DragFlg are plain Integers that start at 0.
    ''' </summary>
    Dim DragFlg As Integer

    ''' <summary>
    ''' Both strings start as Nothing rather than an empty string, so length or path operations on
    ''' them need a prior assignment.
    ''' </summary>
    Dim MailFile As String
    Dim MailTemp As String
    Dim PreMailNo As Integer
    ''' <summary>
    ''' These are stored as Integer rather than Boolean, so the code that sets them decides what
    ''' each value means; both start at 0.
    ''' </summary>
    Dim KeyShift As Integer
    Dim KeyCtrl As Integer
    Dim ViewPass As Integer

    ''' <summary>
    ''' This list is created together with the form, so it is never Nothing once the form exists.
    ''' </summary>
    Dim SaveList As New ArrayList

    ''' <summary>
    ''' A Size is a structure, so these fields start as 0 by 0 rather than Nothing.
    ''' </summary>
    Dim SaveTreeViewSize As Size
    Dim SaveListViewSize As Size

    Dim HtmlText As String
    ''' <summary>
    ''' This list is created with the form, like SaveList, so callers can add to it without first
    ''' checking for Nothing.
    ''' </summary>
    Dim pathTbl As New ArrayList
    Dim saveColor As System.Drawing.Color

    ''' <summary>
    ''' This second form object is built by a field initializer. It therefore exists as soon as
    ''' frmMain is constructed, before InitializeComponent runs in New, but it is not shown by this
    ''' line.
    ''' </summary>
    Dim frmRun2 As New frmRun()

    ''' <summary>
    ''' This starts at 0.
    ''' </summary>
    Dim saveSeqNo As Integer
    ''' <summary>
    ''' Color is a structure, so both fields start as Color.Empty, which compares unequal to every
    ''' named color.
    ''' </summary>
    Dim WkForeColor As Drawing.Color
    Dim WkBackColor As Drawing.Color

    ''' <summary>
    ''' This starts at 0.
    ''' </summary>
    Dim svColumn As Integer
    ''' <summary>
    ''' Both lists are created with the form and start empty.
    ''' </summary>
    Dim addList As New ArrayList
    Dim nameList As New ArrayList

#Region " Windows form designer-generated code "
    ''' <summary>
    ''' This container collects the designer-created components that need disposal. Dispose only
    ''' releases it when it is not Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every WithEvents field wires up the handlers whose Handles clauses name it when an object is
    ''' assigned to it. Assigning a new object detaches those handlers from the old one and attaches
    ''' them to the new one.
    ''' </summary>
    Friend WithEvents ToolBarButton13 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton14 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton15 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton16 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu3 As System.Windows.Forms.ContextMenu
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    ''' <summary>
    ''' The AxWebBrowser fields are ActiveX control wrappers. They are one reason the entry point
    ''' must run on a single-threaded apartment thread.
    ''' </summary>
    Friend WithEvents AxWebBrowser3 As AxSHDocVw.AxWebBrowser
    Friend WithEvents menuTool As System.Windows.Forms.MenuItem
    Friend WithEvents menuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents menuSaveAll As ImageMenuItem
    Friend WithEvents menuSaveAllA As ImageMenuItem
    Friend WithEvents menuSaveAllR As ImageMenuItem
    Friend WithEvents menuSaveAllS As ImageMenuItem
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents menuPrint As ImageMenuItem
    Friend WithEvents ContextMenu4 As System.Windows.Forms.ContextMenu
    Friend WithEvents ToolBarButton17 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ToolBarButton7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents menuPreview As ImageMenuItem
    Friend WithEvents menuSetting As ImageMenuItem
    Friend WithEvents menuExit As ImageMenuItem
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents RichTextBox2 As System.Windows.Forms.RichTextBox
    Friend WithEvents menuFind As ImageMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents menuSelectAll As ImageMenuItem
    Friend WithEvents menuOption As ImageMenuItem
    Friend WithEvents menuAddress As ImageMenuItem
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents menuAttach As ImageMenuItem
    Friend WithEvents menuSep3 As System.Windows.Forms.MenuItem
    Friend WithEvents menuFilterSet As ImageMenuItem
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents menuFilter As ImageMenuItem
    Friend WithEvents menuSep4 As System.Windows.Forms.MenuItem
    Friend WithEvents menuRebuild As ImageMenuItem
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents menuHelp2 As ImageMenuItem
    Friend WithEvents menuRegist As ImageMenuItem
    Friend WithEvents menuVersion As ImageMenuItem
    Friend WithEvents menu4FolderNew As ImageMenuItem
    Friend WithEvents menu4FolderDel As ImageMenuItem
    Friend WithEvents menu4FolderChg As ImageMenuItem
    Friend WithEvents menu4Sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents menu4Save As ImageMenuItem
    Friend WithEvents menu4Delete As ImageMenuItem
    Friend WithEvents ColumnHeader21 As System.Windows.Forms.ColumnHeader
    Friend WithEvents menu4Sep2 As System.Windows.Forms.MenuItem
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents menu2Sep2 As System.Windows.Forms.MenuItem
    Friend WithEvents menu4Search As ImageMenuItem
    Friend WithEvents menu4Attach As ImageMenuItem
    Friend WithEvents menu4Repare As ImageMenuItem
    Friend WithEvents menu2Delete As ImageMenuItem
    Friend WithEvents menu4Sep3 As System.Windows.Forms.MenuItem
    Friend WithEvents menu4Trush As ImageMenuItem
    Friend WithEvents menu4Sep4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents menu4Propaty As ImageMenuItem
    Friend WithEvents menu2Save As ImageMenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents menu2Color As ImageMenuItem
    Friend WithEvents menu2Sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents menu2Color0 As ImageMenuItem
    Friend WithEvents menu2Color1 As ImageMenuItem
    Friend WithEvents menu2Color2 As ImageMenuItem
    Friend WithEvents menu2Color3 As ImageMenuItem
    Friend WithEvents menu2Color4 As ImageMenuItem
    Friend WithEvents menu2Color5 As ImageMenuItem
    Friend WithEvents menu2Color6 As ImageMenuItem
    Friend WithEvents ToolBarButton18 As System.Windows.Forms.ToolBarButton
    Friend WithEvents menu2Color7 As ImageMenuItem
    Friend WithEvents menu2AddAdd As ImageMenuItem
    Friend WithEvents menu2Sep3 As System.Windows.Forms.MenuItem
    Friend WithEvents menu2Propaty As ImageMenuItem
    Friend WithEvents menu2SelAll As ImageMenuItem
    Friend WithEvents menu5Recv As ImageMenuItem
    Friend WithEvents menu5Send As ImageMenuItem
    Friend WithEvents ImageList4 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarButton22 As System.Windows.Forms.ToolBarButton
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents AxWebBrowser2 As AxSHDocVw.AxWebBrowser
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents ContextMenu5 As System.Windows.Forms.ContextMenu
    Friend WithEvents AxWebBrowser1 As AxSHDocVw.AxWebBrowser
    Friend WithEvents ToolBarButton21 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton20 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton19 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents menuFile As System.Windows.Forms.MenuItem
    Friend WithEvents menuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents menuOpen As ImageMenuItem
    Friend WithEvents menuSave As ImageMenuItem
    Friend WithEvents menuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents menuSep2 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Image lists supply icons by index to the tree, list and toolbar controls that reference
    ''' them, so reordering images changes which icon each index shows.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList

    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar

    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
#End Region

    ''' <summary>
    ''' STAThread puts the UI thread in a single-threaded COM apartment. Windows Forms features such
    ''' as the clipboard, drag and drop, common dialogs and the hosted ActiveX browsers require
    ''' this.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        ' Run returns when this form closes, and the process ends when Main returns.
        Application.Run(New frmMain())
    End Sub

    ''' <summary>
    ''' InitializeComponent creates the controls held in the WithEvents fields. Any code added here
    ''' that touches a control must come after this call, because those fields are Nothing before it
    ''' runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The form follows the standard dispose pattern. When disposing is False, the call comes from
    ''' finalization, and other managed objects must not be touched.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit dispose and only if it was created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call must still run in both cases. It destroys the window handle and disposes
        ' the form's child controls.
        MyBase.Dispose(disposing)
    End Sub
End Class
