' Base class for testing tree nodes against a set of search conditions. CheckCondition walks each
' condition held in mCondition, picks the nodes it applies to (the node itself, an ancestor, or
' descendants at a given depth) and passes each one to the subclass's CheckConditionSub.
' GetTargetNodeData fills two shared lists that CheckCondition clears before each condition:
' ancestors go into the And list and descendants into the Or list. SearchString lets subclasses
' match text as a plain substring or a regular expression.
Option Strict On
Imports MarkupTreeLib.BelvoRo.VB

Public MustInherit Class AppBaseNodeSelectClass
    Implements AppNodeSelectInterface

    Protected mTreeCtrl As TreeAndPanelContorlClass
    Protected mTopNode As DataClass
    Protected mPath As String

    ''' <summary>
    ''' Starts empty, so CheckCondition returns False until conditions are supplied.
    ''' </summary>
    Protected mCondition As New DataClass
    Protected mTargetNodeListOfAnd As New ArrayList
    Protected mTargetNodeListOfOr As New ArrayList
    Protected mTargetString As String


    Public WriteOnly Property TreeCtrl As TreeAndPanelContorlClass Implements AppNodeSelectInterface.TreeCtrl
        Set(value As TreeAndPanelContorlClass)
            mTreeCtrl = value
        End Set
    End Property

    Public WriteOnly Property Path As String Implements AppNodeSelectInterface.Path
        Set(value As String)
            mPath = value
        End Set
    End Property

    Public WriteOnly Property TopNode As DataClass Implements AppNodeSelectInterface.TopNode
        Set(value As DataClass)
            mTopNode = value
        End Set
    End Property

    Public WriteOnly Property Condition As DataClass Implements AppNodeSelectInterface.Condition
        Set(value As DataClass)
            mCondition = value
        End Set
    End Property
    Public ReadOnly Property TargetString As String Implements AppNodeSelectInterface.TargetString
        Get
            Return mTargetString
        End Get
    End Property

    ''' <summary>
    ''' Collects one Boolean per And-list node and one combined Boolean per Or list, then returns
    ''' True only if at least one was collected and all are True. Example: condition 1 targets the
    ''' node itself and matches, giving [True]; condition 2 targets grandchildren, three are found
    ''' and one matches, giving [True, True], so the result is True.
    ''' </summary>
    Public Function CheckCondition(ByRef vNodeData As DataClass) As Boolean Implements AppNodeSelectInterface.CheckCondition
        Dim aResult As Boolean = False
        Dim aInResult As Boolean
        Dim aListArray As New ArrayList
        Dim aDirect As Boolean
        For Each aKey As String In mCondition.Key
            Dim aData As DataClass = mCondition.Thread(aKey)
            mTargetNodeListOfAnd.Clear()
            mTargetNodeListOfOr.Clear()
            '検索対象が自身なら
            If aData.Thread("rdoTargetNode1").DataValue("Checked") = "True" Then
                mTargetNodeListOfAnd.Add(vNodeData)
                aDirect = True
            Else
                '上位または下位のNodeを引数として使用する
                If GetTargetNodeData(vNodeData, CInt(aData.Thread("cboTargetNo").DataValue("SelectedValue")),
                                           aData.Thread("cboTargetNode").DataValue("SelectedValue")) = False Then
                    ' An ancestor or descendant that does not exist fails the whole check at once,
                    ' skipping any later conditions.
                    Return False
                End If
                aDirect = False
            End If

            '対象Node集合の作成（coなら特定のLevelのすべてのNode、</>なら該当のNode
            '検索条件の成立を確認


            For Each aTargetNode As DataClass In mTargetNodeListOfAnd
                aListArray.Add(CheckConditionSub(aTargetNode, mCondition.Thread(aKey), aDirect))
            Next
            If mTargetNodeListOfOr.Count > 0 Then
                aInResult = False
                ' Any one matching descendant satisfies the condition; the loop stops checking
                ' after the first match.
                For Each aTargetNode As DataClass In mTargetNodeListOfOr
                    If aInResult = True Then
                        Exit For
                    End If
                    aInResult = aInResult Or CheckConditionSub(aTargetNode, mCondition.Thread(aKey), aDirect)
                Next
                aListArray.Add(aInResult)
            End If

        Next

        ' Reached when there are no conditions, so an empty condition set matches nothing.
        If aListArray.Count = 0 Then
            Return False
        End If
        For Each aJudge As Boolean In aListArray
            If aJudge = False Then
                Return False
            End If
        Next
        Return True

    End Function
    Protected MustOverride Function CheckConditionSub(ByVal vNodeData As DataClass, vConditionData As DataClass, vDirect As Boolean) As Boolean
    ''' <summary>
    ''' An empty search string matches every target. The ignore-case box is read only in regex mode,
    ''' and a malformed pattern makes Regex.Match throw out of this method.
    ''' </summary>
    Protected Function SearchString(vTargetString As String, vConditionData As DataClass) As Boolean Implements AppNodeSelectInterface.SearchString
        Dim aString As String
        aString = vConditionData.Thread("txtSearchString").DataValue("Text")
        If aString <> "" Then
            If vConditionData.Thread("chkRegExp").DataValue("Checked") = "True" Then
                Dim aRegOption As System.Text.RegularExpressions.RegexOptions = Text.RegularExpressions.RegexOptions.None
                If vConditionData.Thread("chkIgnoreCase").DataValue("Checked") = "True" Then
                    aRegOption = Text.RegularExpressions.RegexOptions.IgnoreCase
                End If
                If System.Text.RegularExpressions.Regex.Match(vTargetString, aString, aRegOption).Success = True Then
                    Return True
                Else
                    Return False
                End If
            Else
                ' InStr returns the 1-based position of the match, or 0 when it is absent.
                If InStr(vTargetString, aString) > 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Any direction other than "Up" is treated as downward.
    ''' </summary>
    Protected Function GetTargetNodeData(ByRef vNodeData As DataClass, vNumber As Integer, vUpOrDown As String, Optional vCurrentNubmer As Integer = 1) As Boolean Implements AppNodeSelectInterface.GetTargetNodeData
        Dim aData As DataClass
        Dim aResult As Boolean = False
        If vUpOrDown = "Up" Then
            aData = vNodeData
            ' Walks vNumber parents: with vNumber 2 the grandparent is added; if the root is
            ' reached first the result is False, and vNumber 0 adds the node itself.
            For anInt As Integer = 1 To vNumber
                If aData.Parent IsNot Nothing Then
                    aData = aData.Parent
                Else
                    aData = Nothing
                    Exit For
                End If
            Next
            If aData IsNot Nothing Then
                mTargetNodeListOfAnd.Add(aData)
                aResult = True
            End If
        Else
            aData = vNodeData
            ' Only Thread-type children whose keys don't end in "Type" count as child nodes.
            ' vCurrentNubmer 1 means direct children, so vNumber 2 recurses once and adds every
            ' grandchild; a vNumber below 1 adds nothing and returns False.
            For Each aKey As String In aData.Key
                If aData.DataType(aKey) = DataClass.eDataType.Thread Then
                    If Right(aKey, 4) <> "Type" Then
                        If vNumber = vCurrentNubmer Then
                            mTargetNodeListOfOr.Add(aData.Thread(aKey))
                            aResult = True
                        ElseIf vNumber > vCurrentNubmer Then
                            If GetTargetNodeData(aData.Thread(aKey), vNumber, vUpOrDown, vCurrentNubmer + 1) Then
                                aResult = True
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return aResult
    End Function

End Class
