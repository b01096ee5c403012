' Base class for the tree display of the main form: it holds the tree control, message helper,
' form and settings data for subclasses and leaves every display operation of AppDispTreeInterface
' to them. Both fields declared WithEvents let subclasses handle events raised by the tree control
' and the message helper.
Option Strict On
Imports MarkupTreeLib.BelvoRo.VB


Public MustInherit Class AppBaseDispTreeClass
    Implements AppDispTreeInterface

    Protected WithEvents mTreeCtrl As TreeAndPanelContorlClass
    Protected WithEvents mMsg As MessageControlClass

    Protected mForm As FormMarkupMain
    Protected mSetting As DataClass

    ''' <summary>
    ''' Protected so only derived classes can create an instance; they set the fields themselves.
    ''' </summary>
    Protected Sub New()
    End Sub

    Public MustOverride ReadOnly Property DispAttribute As Hashtable Implements AppDispTreeInterface.DispAttribute

    Public MustOverride Sub DispTreeBeforeProc() Implements AppDispTreeInterface.DispTreeBeforeProc
    ''' <summary>
    ''' The vAddMode parameter uses the interface's AddMode, not the enum nested in this class.
    ''' </summary>
    Public MustOverride Sub DispTreeBeforeProc(vParseData As DataClass, vCurrentTreeNode As TreeNode, vTreeView As TreeView, vAddMode As AppDispTreeInterface.AddMode, Optional vFileName As String = "") Implements AppDispTreeInterface.DispTreeBeforeProc
    Public MustOverride Function DispTree(ByRef vFileName As String, ByRef vData As DataClass, ByRef vTreeNodes As TreeNodeCollection, ByRef vTreeNode As TreeNode, vFirstFlag As Boolean, Optional ByRef vIndex As Integer = -1) As TreeNode Implements AppDispTreeInterface.DispTree
    Public MustOverride Function DispTree() As TreeNode Implements AppDispTreeInterface.DispTree
    Public MustOverride Sub SetDispAttributeList() Implements AppDispTreeInterface.SetDispAttributeList
    Public MustOverride Sub UpdateTreeNodeText(vPanelFullPathKey As String) Implements AppDispTreeInterface.UpdateTreeNodeText
    Public MustOverride Sub UpdateAllTreeNodeText(vPanelFullPathKey As String) Implements AppDispTreeInterface.UpdateAllTreeNodeText
    Public MustOverride Function GetColorInSettingType(vName As String) As System.Drawing.Color Implements AppDispTreeInterface.GetColorInSettingType

    Public MustOverride Sub ReIndex(Optional vNode As TreeNode = Nothing) Implements AppDispTreeInterface.ReIndex
    Public MustOverride Sub CollapseNodeSpecified(ByVal aTreeNode As System.Windows.Forms.TreeNode) Implements AppDispTreeInterface.CollapseNodeSpecified


    ''' <summary>
    ''' Declared with the same two members as the add mode used by the tree-building methods, but
    ''' this nested type is separate from it.
    ''' </summary>
    Public Enum AddMode
        eAdd
        eInsert
    End Enum
End Class
