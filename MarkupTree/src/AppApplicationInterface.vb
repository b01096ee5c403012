' Declares the contract that the markup editor's application object offers to the rest of the
' program. Properties expose its state: the ident text box, undo, tree, message and setting
' objects, and the file path, encoding and BOM flag. Methods paste, load, copy, delete, save and
' check tree nodes. The other interfaces attach through it, because DispTree, ContextMenu and
' PropertyClass return AppDispTreeInterface, AppMenuInterface and AppPropertyInterface. IdentText
' is the only property callers can assign; all the others are read-only, so the implementer owns
' that state.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports MarkupTreeLib.BelvoRo
Imports MarkupTreeLib.BelvoRo.VB

''' <summary>
''' マークアップエディタでAppApplicationClassが
''' AppApplicationClassで定義されているもの及びそのほかに必要なインターフェイス
''' </summary>
Public Interface AppApplicationInterface
    Property IdentText() As TextBox
    ReadOnly Property Undo() As AppUndoClass
    ReadOnly Property TreeCtrl() As TreeAndPanelContorlClass
    ReadOnly Property Tree() As TreeViewSaveLoadClass
    ReadOnly Property Msg() As MessageControlClass
    ReadOnly Property Setting() As DataClass
    ''' <summary>
    ''' The same kind of Hashtable is passed ByRef to SetEmptyElementList, isEmptyElement and
    ''' isEmptyElementByNode, so an implementation may replace the caller's table variable rather
    ''' than only fill it.
    ''' </summary>
    ReadOnly Property EmptyElement() As Hashtable
    ReadOnly Property OpenFilePath() As String
    ReadOnly Property Encoding() As System.Text.Encoding
    ReadOnly Property Bom() As Boolean
    ReadOnly Property DispTree() As AppDispTreeInterface
    ReadOnly Property PasteNode() As TreeNode
    ReadOnly Property ContextMenu() As AppMenuInterface
    ReadOnly Property LoadSourceNow() As Boolean
    ReadOnly Property PropertyClass() As AppPropertyInterface
    ReadOnly Property FormIncrementalSearch() As FormIncrementalSearch
    ReadOnly Property ImeInput() As Boolean
    ReadOnly Property CssClassList() As AppCssClassListClass
    ReadOnly Property NewLine() As String
    Sub CloseIncrementalSearchForm()
    Sub HideIncrementalSearchForm()
    Function PasteSource(ByVal vTreeNode As TreeNode, ByVal vText As String) As TreeNode
    ''' <summary>
    ''' Unlike PasteSource, this takes a position index and an optional top node name, so a caller
    ''' chooses where the pasted source goes.
    ''' </summary>
    Function InsertSourcePaste(ByVal vIndex As Integer, ByVal vTreeNode As TreeNode, ByVal vText As String, Optional vTopNodeName As String = "") As TreeNode
    Function LoadSource(ByVal vFileName As String, ByVal vSelectedNode As TreeNode) As Boolean
    ''' <summary>
    ''' The check mode is an enumeration nested in AppBaseApplicationClass, so callers must
    ''' reference that class to pick a mode.
    ''' </summary>
    Function CopySource(ByVal vTreeNode As TreeNode, ByVal vCheckMode As AppBaseApplicationClass.enumSaveFileCheckMode) As String
    Sub DoUndo()
    ''' <summary>
    ''' Both the behavior and the node are ByRef, so the implementation can hand a different value
    ''' back to the caller; vContinueFlag is False when omitted.
    ''' </summary>
    Sub SetUndoDataOfDelete(ByRef vBehavior As AppUndoClass.eBehavior, ByRef vTreeNode As TreeNode, Optional ByVal vContinueFlag As Boolean = False)
    Sub DeleteNode(ByVal vTreeNode As TreeNode)
    Sub DeleteNodeWithOutTargetNode(ByVal vTreeNode As TreeNode)
    Sub CreateContextMenu(ByVal vTreeNode As TreeNode)
    Sub DisplayNodePath(ByVal vTreeNode As TreeNode)
    Function Save() As Boolean
    ''' <summary>
    ''' SaveAs takes the encoding explicitly, while Save has no parameters; the current encoding is
    ''' visible only through the Encoding property.
    ''' </summary>
    Function SaveAs(ByVal vEncoding As System.Text.Encoding) As Boolean
    Sub SetToolStripWriteSetting()
    Sub SetEmptyElementList(ByVal vSelectedSetting As String, ByRef vEmptyElement As Hashtable)
    Function isEmptyElement(ByVal vTag As String, ByRef vEmptyElement As Hashtable) As Boolean
    Function isEmptyElementByNode(ByVal vTreeNode As TreeNode, ByRef vEmptyElement As Hashtable) As Boolean
    Function ExistsSettingType(ByVal vSelectedSetting As String) As String
    Sub SetGridViewColumn(ByVal vGridView As DataGridView)
    ''' <summary>
    ''' These take a TextBox argument, so handlers can be attached to or detached from a box other
    ''' than the one held in IdentText.
    ''' </summary>
    Sub IdentTextAddHandler(ByVal vTextBox As TextBox)
    Sub IdentTextRemoveHandler(ByVal vTextBox As TextBox)

    ''' <summary>
    ''' The sender is typed Object, so any menu item or control can be passed along with the name
    ''' and tag.
    ''' </summary>
    Sub ExecuteProc(ByVal vName As String, ByVal vTag As String, ByVal vMenuSender As Object)
    Sub CutOnlyChecked(ByVal vTreeNode As TreeNode)
    Sub CopyOnlyChecked(ByVal vTreeNode As TreeNode)
    Sub CheckAllNode(ByVal vTreeNode As TreeNode)
    Sub UnCheckAllNode(ByVal vTreeNode As TreeNode)
    Sub ShowAttributeEditor(ByVal vNode As TreeNode)
    Sub ShowSelect(ByVal vNode As TreeNode)
    Function ShowColorDialog(ByVal vString As String, ByVal vConfig As DataClass, ByVal vForm As Form) As String
    Sub SetColor()
    Function FilterNodeText(ByVal vText As String) As String
    Sub SetTreeDispLength()
End Interface
