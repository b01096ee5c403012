' Declares node selection by condition. Write-only inputs set the tree control, path, top node and
' condition. CheckCondition, SearchString and GetTargetNodeData then test or locate node data.
Option Strict On
Option Explicit On

Imports MarkupTreeLib.BelvoRo
Imports MarkupTreeLib.BelvoRo.VB

''' <summary>
''' AppApplicationClassの中
''' </summary>
Interface AppNodeSelectInterface
    WriteOnly Property TreeCtrl() As TreeAndPanelContorlClass
    WriteOnly Property Path() As String
    WriteOnly Property TopNode() As DataClass
    WriteOnly Property Condition() As DataClass
    ReadOnly Property TargetString() As String

    Function CheckCondition(ByRef vNodeData As DataClass) As Boolean
    Function SearchString(ByVal vTargetString As String, ByVal vConditionData As DataClass) As Boolean
    ''' <summary>
    ''' vNodeData is ByRef, so a node found can come back through it alongside the Boolean result;
    ''' vCurrentNubmer is 1 when omitted.
    ''' </summary>
    Function GetTargetNodeData(ByRef vNodeData As DataClass, ByVal vNumber As Integer, ByVal vUpOrDown As String, Optional ByVal vCurrentNubmer As Integer = 1) As Boolean
End Interface
