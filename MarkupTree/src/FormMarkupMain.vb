Imports System.IO '2015/06/03

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormMarkupMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base class dispose even if disposing the components throws;
        ' without it the form's own resources would not be released.
        Try
            ' The components are released only on explicit disposal, not on the finalizer path
            ' where they may already be finalized. The field is Nothing when it was never
            ' assigned, so it must be checked first.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposing the container also disposes every component registered with it, so
                ' those components need no separate Dispose call here.
                components.Dispose()
            End If
        Finally
            ' Passing the flag on lets the base class tell explicit disposal from finalization.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields let Handles clauses bind handlers to these controls. Assigning another
    ''' instance to a field moves those handlers to the new control and detaches them from the old
    ''' one.
    ''' </summary>
    Friend WithEvents PanelBase As System.Windows.Forms.Panel
    ''' <summary>
    ''' A SplitContainer holds two panels divided by a movable splitter. Its field is Friend, like
    ''' the other control fields, so code anywhere in the same assembly can reach these controls,
    ''' not only this form.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' An ImageList stores images that list and tree controls refer to by index or key; an index
    ''' outside the stored range shows no image.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents PanelGeneric As System.Windows.Forms.Panel
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    ''' <summary>
    ''' Radio buttons that share one parent container uncheck each other automatically while
    ''' AutoCheck is on, so at most one button in such a group is checked at a time.
    ''' </summary>
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents MenuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A TextBox raises TextChanged when code assigns its Text as well as when the user types, so
    ''' handlers of this box see both kinds of change.
    ''' </summary>
    Friend WithEvents txtTag As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents mnuFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelComment As System.Windows.Forms.Panel
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PanelText As System.Windows.Forms.Panel
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PanelTag As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolLibrary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveAsSJIS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveAsUTF8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelScript As System.Windows.Forms.Panel
    Friend WithEvents txtScript As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PanelStyle As System.Windows.Forms.Panel
    Friend WithEvents txtStyle As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents mnuToolSetting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    ''' <summary>
    ''' A ToolStripComboBox reports no selection with a SelectedIndex of -1, which any handler
    ''' reading this box must allow for.
    ''' </summary>
    Friend WithEvents ToolStripWriteSetting As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOpenConfigFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelTagPath As System.Windows.Forms.Panel
    ''' <summary>
    ''' A LinkLabel raises LinkClicked rather than navigating by itself, so any action taken on a
    ''' click comes from a handler.
    ''' </summary>
    Friend WithEvents linkTagPath As System.Windows.Forms.LinkLabel
    Friend WithEvents mnuHelpIndex As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Setting Value outside the range from Minimum to Maximum throws ArgumentOutOfRangeException;
    ''' with the default range of 0 to 100, a value of 101 fails.
    ''' </summary>
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents mnuVTagBatchReplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblNewLine As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' A TableLayoutPanel places each child control in a row and column cell instead of at a free
    ''' position.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents mnuAllFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAllFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' An ErrorProvider shows its icon beside a control after SetError is called with non-empty
    ''' text, and calling SetError with an empty string removes the icon again.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' One ToolTip component serves many controls, each given its own text through SetToolTip.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' CheckedChanged fires when code sets Checked as well as when the user clicks, so handlers run
    ''' in both cases.
    ''' </summary>
    Friend WithEvents chkChildSelector As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Both grids are declared with the CustomDataGridView type from MarkupTreeLib rather than the
    ''' standard DataGridView.
    ''' </summary>
    Friend WithEvents grdCssProperty As MarkupTreeLib.BelvoRo.VB.CustomDataGridView
    Friend WithEvents grdMarkupProperty As MarkupTreeLib.BelvoRo.VB.CustomDataGridView

    ''' <summary>
    ''' The fields below lack WithEvents, so no Handles clause can bind to their events. Being
    ''' Private in a partial class, they are still visible to every other part of FormMarkupMain.
    ''' </summary>
    Private mTagAttributeContextMenu As AppMarkupAttributeMenuClass
    ''' <summary>
    ''' A reference-type field starts as Nothing until assigned, so code reading this node must
    ''' check for Nothing before using it.
    ''' </summary>
    Private mDragNode As TreeNode
    Private mApp As AppApplicationInterface

    ''' <summary>
    ''' A Boolean field starts as False until some code sets it.
    ''' </summary>
    Private mUpdateGrid As Boolean
    ''' <summary>
    ''' Starts as Nothing, like the other TreeNode fields, until code assigns a node to it.
    ''' </summary>
    Private mAfterSelectNode As TreeNode
    '2015/06/03
    Private mChangeEventNode As TreeNode
    ''' <summary>
    ''' Starts as Nothing, like the other reference-type fields above, so any use must allow for an
    ''' unassigned menu item.
    ''' </summary>
    Private mItem As ToolStripMenuItem

    '２度書き込みの不具合対策
    Private mWriteSettingSelectedIndexChanged As Boolean
End Class
