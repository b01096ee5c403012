Partial Class FormMarkupMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents PanelInnerScript As System.Windows.Forms.Panel
    Friend WithEvents txtInnerScript As System.Windows.Forms.TextBox
    Friend WithEvents lblInnerScript As System.Windows.Forms.Label

    Friend WithEvents TreeView1 As MarkupTreeLib.BelvoRo.VB.CustomTreeViewClass
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PanelCss As System.Windows.Forms.Panel
    Friend WithEvents PanelSelector As System.Windows.Forms.Panel
    Friend WithEvents txtSelector As System.Windows.Forms.TextBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PanelExclusion As System.Windows.Forms.Panel
    Friend WithEvents txtExclusion As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PanelAtRule As System.Windows.Forms.Panel
    Friend WithEvents txtAtRule As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSourceType As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ImageListOfDrag As System.Windows.Forms.ImageList
    Friend WithEvents mnuEdit As ToolStripMenuItem
    Friend WithEvents mnuUndo As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents mnuCutOnlyChecked As ToolStripMenuItem
    Friend WithEvents mnuCopyOnlyChecked As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents mnuAllCheck As ToolStripMenuItem
    Friend WithEvents mnuAllUnCheck As ToolStripMenuItem
    Friend WithEvents mnuCheckCondition As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents mnuAttributeEditor As ToolStripMenuItem
    Friend WithEvents mnuOpenBrowser As ToolStripMenuItem
    Friend WithEvents chkEmptyElement As CheckBox
    Friend WithEvents PanelQuestion As Panel
    Friend WithEvents txtQuestion As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents PanelExclamation As Panel
    Friend WithEvents txtExclamation As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents PanelConditionalSection As Panel
    Friend WithEvents txtConditionalSection As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents lblNodeCount As ToolStripStatusLabel
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Timer2 As Timer
    Friend WithEvents lblEncoding As ToolStripStatusLabel
    Friend WithEvents FileSystemWatcher1 As IO.FileSystemWatcher
    Friend WithEvents ToolStripSplitButton1 As ToolStripSplitButton
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents mnuReload As ToolStripMenuItem
End Class
