' Declares the tree display operations the application class uses: building tree nodes from
' DataClass data, refreshing node text, getting colors by setting type, reindexing and collapsing
' nodes. AddMode is passed to DispTreeBeforeProc to say whether built nodes are added or inserted.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports MarkupTreeLib.BelvoRo.VB

''' <summary>
''' DispTreeBaseで定義されていて、DispTreeで独自実装するもの
''' 通常のTreeViewの構造をした、Applicationクラスで使用するもの
''' </summary>
Public Interface AppDispTreeInterface
    Enum AddMode
        eAdd
        eInsert
    End Enum
    ReadOnly Property DispAttribute() As Hashtable
    Sub DispTreeBeforeProc()
    ''' <summary>
    ''' Almost every argument is ByRef, so the implementation can replace the caller's file name,
    ''' data, collection and node. vIndex is -1 when omitted.
    ''' </summary>
    Function DispTree(ByRef vFileName As String, ByRef vData As DataClass, ByRef vTreeNodes As TreeNodeCollection, ByRef vTreeNode As TreeNode, ByVal vFirstFlag As Boolean, Optional ByRef vIndex As Integer = -1) As TreeNode
    Function DispTree() As TreeNode
    Sub SetDispAttributeList()
    Sub UpdateTreeNodeText(ByVal vPanelFullPathKey As String)
    Sub UpdateAllTreeNodeText(ByVal vPanelFullPathKey As String)
    Sub DispTreeBeforeProc(ByVal vParseData As DataClass, ByVal vCurrentTreeNode As TreeNode, ByVal vTreeView As TreeView, ByVal vAddMode As AddMode, Optional ByVal vFileName As String = "")
    Function GetColorInSettingType(ByVal vName As String) As System.Drawing.Color
    ''' <summary>
    ''' vNode may be omitted, and it then arrives as Nothing.
    ''' </summary>
    Sub ReIndex(Optional ByVal vNode As TreeNode = Nothing)
    Sub CollapseNodeSpecified(ByVal aTreeNode As TreeNode)
End Interface
