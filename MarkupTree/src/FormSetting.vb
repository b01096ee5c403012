' Declares the controls and private state of a Windows Forms settings window. The controls are
' radio buttons, check boxes, labels, text boxes, a tab control with tab pages, group boxes, a
' panel, and font pickers: a list box, a combo box and a list view with column headers. Option
' Strict On forbids implicit narrowing conversions, so any value read from these controls must be
' converted explicitly.
Option Strict On
Option Explicit On


Imports MarkupTreeLib.BelvoRo.VB

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormSetting
	Inherits System.Windows.Forms.Form

	'Windows フォーム デザイナに必要です。
	Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets this class bind its methods to each control's events with Handles clauses,
    ''' and assigning a different control to the field moves those bindings to the new control.
    ''' </summary>
    Friend WithEvents rdoReadReplaceTargetAttribute As System.Windows.Forms.RadioButton
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents rdoReadReplaceTargetText As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnHeader25 As System.Windows.Forms.ColumnHeader
    Friend WithEvents rdoWriteReplaceTargetAttribute As System.Windows.Forms.RadioButton
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents rdoWriteReplaceTargetText As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnHeader26 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkCssDontOutEmptyProperty As System.Windows.Forms.CheckBox
    Friend WithEvents chkPropertyOfWord As System.Windows.Forms.CheckBox
    Friend WithEvents chkTagOfWord As System.Windows.Forms.CheckBox
    Friend WithEvents chkCssPropertyOfWord As System.Windows.Forms.CheckBox
    Friend WithEvents chkHighLevelSetting As System.Windows.Forms.CheckBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chkBackupHistory As System.Windows.Forms.CheckBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents txtBackupFolder As System.Windows.Forms.TextBox
    Friend WithEvents chkBackup As System.Windows.Forms.CheckBox
    Friend WithEvents chkFirstSaveCheck As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' These fields use short type names, unlike the fully qualified ones above. They resolve only
    ''' through a project-level import of System.Windows.Forms. If a type with the same name is
    ''' added to MarkupTreeLib.BelvoRo.VB, the reference becomes ambiguous.
    ''' </summary>
    Friend WithEvents tabCommonSetting As TabControl
    Friend WithEvents TabPage7 As TabPage
    Friend WithEvents TabPage8 As TabPage
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents Label51 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents lblFontTarget As Label
    Friend WithEvents Label48 As Label
    ''' <summary>
    ''' The size is picked from a combo box, so it may arrive as text and needs an explicit
    ''' conversion before numeric use under Option Strict.
    ''' </summary>
    Friend WithEvents cboFontSize As ComboBox
    Friend WithEvents lstFontName As ListBox
    Friend WithEvents livFont As ListView
    Friend WithEvents ColumnHeader7 As ColumnHeader
    Friend WithEvents ColumnHeader8 As ColumnHeader
    Friend WithEvents ColumnHeader28 As ColumnHeader
    Friend WithEvents TabPage9 As TabPage
    Friend WithEvents Label14 As Label
    Friend WithEvents chkTreeInsertFocus As CheckBox
    Friend WithEvents PanelCssTreeSetting As Panel
    Friend WithEvents chkCssTreeInsertFocus As CheckBox
    Friend WithEvents Label49 As Label
    ''' <summary>
    ''' The length is typed as free text, so empty or non-numeric input has to be handled wherever
    ''' it is parsed.
    ''' </summary>
    Friend WithEvents txtTreeDispLength As TextBox
    Friend WithEvents Label52 As Label
    Friend WithEvents txtCssTreeDispLength As TextBox
    Friend WithEvents Label53 As Label

	Private mContextMenu As BelvoRo.VB.AppSettingMenuClass
	''' <summary>
	''' These reference fields have no initializer, so they stay Nothing until assigned, and using
	''' them before then raises a NullReferenceException.
	''' </summary>
	Private mSetting As DataClass
    Private mApp As AppApplicationInterface

	''' <summary>
	''' This flag starts as False, and because it is Private, only members of this class can change
	''' it.
	''' </summary>
	Private mFontInitialProc As Boolean

End Class
