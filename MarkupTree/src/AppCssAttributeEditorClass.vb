' Edits CSS rules kept in a DataClass tree through the attribute form. The constructor switches
' the form to its CSS panel and grid, and DispIdentList walks the tree to list each matching
' selector with its declarations. The edit methods then apply the grid rows to every checked list
' entry. mWorkData links list entries to tree nodes: each thread holds the entry's list position
' (Idx), its text (Tag), its relative level (Lv) and a reference to its SelectorType node (Ref).
' Declarations are rows keyed "0" for name, "1" for value and "2" for a flag that, when "True",
' shows the row as a CSS comment.
Option Strict Off
Option Explicit On
Imports System.Text.RegularExpressions
Imports MarkupTreeLib.BelvoRo.VB

Public Class AppCssAttributeEditorClass
    Inherits AppBaseAttributeEditorClass


    Public Sub New(ByVal vForm As FormAttributeEditor, ByVal vTopNode As DataClass, ByVal vApp As AppApplicationInterface, ByVal vAppProperty As AppPropertyInterface)
        MyBase.New(vForm, vTopNode, vApp, vAppProperty)

        Dim vTarget As Panel = mForm.PanelCss
        With vTarget
            .Visible = True
            .Dock = DockStyle.Fill
        End With

        mForm.PanelGeneric.Visible = False

        mApp.SetGridViewColumn(mForm.grdCssProperty)
        ' Set once the columns exist: Mono's DataGridView fails adding columns to an auto-sized grid.
        mForm.grdCssProperty.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        mApp.IdentTextAddHandler(mForm.txtSelector)
        ' The grid gets the property class's handlers and becomes mAppProperty's GridProperty, so
        ' property editing elsewhere works on this CSS grid.
        mApp.PropertyClass.GridPropertyAddHandler(mForm.grdCssProperty)
        mAppProperty.GridProperty = mForm.grdCssProperty

    End Sub

    ''' <summary>
    ''' Recursive walk: a node holding a SelectorType thread yields one list entry, then each child
    ''' thread whose key fits the selector pattern is visited with the same vTopLevelNo, so levels
    ''' stay relative to the first call.
    ''' </summary>
    Public Overrides Sub DispIdentList(ByRef vData As DataClass, ByVal vTopLevelNo As Integer)
        Dim vOneAttrib As New DataClass
        Dim vIdentText As String

        With vData
            If .Exists("SelectorType") Then
                With .Thread("SelectorType")
                    vIdentText = .Thread("txtSelector").DataValue("Text")

                    If .Exists("grdCssProperty") Then
                        With .Thread("grdCssProperty").Thread("List")

                            For Each vKey As String In .Key
                                With .Thread(vKey)
                                    ' A row is skipped only when both name and value are empty; a
                                    ' row with a name but no value still yields "name:;".
                                    If .DataValue("0").Length > 0 Or .DataValue("1").Length > 0 Then
                                        If .DataValue("2") = "True" Then
                                            vOneAttrib.AddData("/* " & .DataValue("0") & ":" & .DataValue("1") & "; */")
                                        Else
                                            vOneAttrib.AddData(.DataValue("0") & ":" & .DataValue("1") & ";")
                                        End If

                                    End If
                                End With
                            Next
                        End With
                    End If
                    ' The selector text comes first, so "p" with the pieces above gives p{...}
                    ' holding both declarations.
                    vIdentText = vIdentText & "{" & vOneAttrib.GetAllDataValue(" ") & "}"

                    SetTargetLevelList()
                    ' The target string is a plain substring test on the whole built text, so it
                    ' can match a selector or any declaration.
                    If vIdentText.IndexOf(mForm.txtTargetString.Text) <> -1 Then
                        ' An empty level box accepts every level; otherwise the depth below
                        ' vTopLevelNo, as a string, must be a key of mTargetLevelList, which
                        ' SetTargetLevelList fills just before.
                        If mForm.txtTargetLevel.Text = "" Or mTargetLevelList.ContainsKey(CStr(vData.Thread("SelectorType").LevelNo - vTopLevelNo)) Then
                            Dim vWorkIdx As DataClass = mWorkData.CreateThread("")
                            ' Items are added checked. Idx is the list position, so later edits
                            ' assume the list has not been rebuilt since.
                            ' One object per row: Mono's CheckedListBox keeps check marks per item
                            ' value, so two equal selectors would share one mark.
                            Dim vItem As New ListBoxItemClass
                            vItem.Add(vIdentText, Nothing)
                            ' Items.Add returns the new item's index, and that index is what the
                            ' edit methods later compare with CheckedIndices.
                            vWorkIdx.AddData(mForm.lstIdent.Items.Add(vItem, True), "Idx")
                            vWorkIdx.AddData(vIdentText, "Tag")
                            vWorkIdx.AddData(vData.Thread("SelectorType").LevelNo - vTopLevelNo, "Lv")
                            vWorkIdx.AddReference(vData.Thread("SelectorType"), "Ref")
                        End If
                    End If

                End With
            End If

            For Each vKey As String In .Key
                ' Regex.Match is not anchored, so any key containing "Selector" or "Top"
                ' qualifies, but only when that key holds a thread.
                If Regex.Match(vKey, "Selector.*|Top").Success And .DataType(vKey) = DataClass.eDataType.Thread Then
                    DispIdentList(.Thread(vKey), vTopLevelNo)
                End If
            Next

        End With

    End Sub

    ''' <summary>
    ''' Empties the whole declaration list of every checked selector, leaving the selector itself in
    ''' place.
    ''' </summary>
    Public Overrides Sub ClearAttribute()
        With mWorkData
            For Each vKey As String In .Key
                With .Thread(vKey)
                    If mForm.lstIdent.CheckedIndices.Contains(.DataValue("Idx")) Then
                        CType(.DataReference("Ref"), DataClass).Thread("grdCssProperty").Thread("List").Clear()
                    End If
                End With
            Next
        End With

        UpdateIdentList()
    End Sub


    Public Overrides Sub DeleteAttribute()
        With mWorkData
            For Each vKey As String In .Key
                With .Thread(vKey)
                    If mForm.lstIdent.CheckedIndices.Contains(.DataValue("Idx")) Then
                        ' Maps each stored declaration name to its list key; two stored rows with
                        ' the same name make Hashtable.Add throw.
                        Dim vHashtable As New Hashtable
                        With CType(.DataReference("Ref"), DataClass).Thread("grdCssProperty").Thread("List")
                            For Each vAttribKey As String In .Key
                                With .Thread(vAttribKey)
                                    vHashtable.Add(.DataValue("0"), vAttribKey)
                                End With
                            Next
                        End With

                        ' The loop stops one short of RowCount, so the grid's last row is never
                        ' read.
                        For vRow As Integer = 0 To mForm.grdCssProperty.RowCount - 2
                            ' Only grid rows whose name already exists in the stored list are
                            ' deleted; other grid rows are ignored.
                            If vHashtable.ContainsKey(mForm.grdCssProperty(0, vRow).Value) Then
                                Dim vClone As New DataClass
                                With CType(.DataReference("Ref"), DataClass).Thread("grdCssProperty").Thread("List")
                                    ' The list is copied and cleared, the matched row is dropped
                                    ' from the copy, and the rest is written back under keys 0, 1,
                                    ' 2 so keys stay contiguous; for example keys 0 color, 1
                                    ' margin, 2 padding become 0 color, 1 padding after margin is
                                    ' deleted.
                                    vClone.SetThread("List", .Clone(False))
                                    .Clear()
                                End With

                                vClone.Thread("List").RemoveData(vHashtable(mForm.grdCssProperty(0, vRow).Value))
                                vHashtable.Remove(mForm.grdCssProperty(0, vRow).Value)

                                Dim vIndex As Integer = 0
                                For Each vAttribValue As String In vClone.Thread("List").Key
                                    CType(mWorkData.Thread(vKey).DataReference("Ref"), DataClass).Thread("grdCssProperty").Thread("List").SetThread(vIndex, vClone.Thread("List").Thread(vAttribValue).Clone(False))
                                    ' The name map is re-pointed to the renumbered keys because
                                    ' later grid rows in this loop look their rows up by name.
                                    vHashtable(vClone.Thread("List").Thread(vAttribValue).DataValue("0")) = CStr(vIndex)
                                    vIndex = vIndex + 1
                                Next
                            End If
                        Next
                    End If
                End With
            Next
        End With

        UpdateIdentList()
    End Sub


    Public Overrides Sub UpdateAttribute()
        UpdateAttributeSub(eUpdateMode.update)
    End Sub


    Public Overrides Sub UpdateAttributeAddValue()
        UpdateAttributeSub(eUpdateMode.addValue)
    End Sub


    Public Overrides Sub UpdateAttributePartialDelete()
        UpdateAttributeSub(eUpdateMode.partialDelete)
    End Sub


    Private Enum eUpdateMode
        update
        addValue
        partialDelete
    End Enum


    ''' <summary>
    ''' Applies each grid row to the matching stored row of every checked selector; update
    ''' overwrites, addValue appends, partialDelete removes words from the value, and only update
    ''' adds rows that are not stored yet.
    ''' </summary>
    Private Sub UpdateAttributeSub(ByVal aUpdateMode As eUpdateMode)
        mForm.txtTag.Focus()

        With mWorkData
            For Each vKey As String In .Key
                With .Thread(vKey)
                    If mForm.lstIdent.CheckedIndices.Contains(.DataValue("Idx")) Then
                        Dim vHashtable As New Hashtable
                        With CType(.DataReference("Ref"), DataClass).Thread("grdCssProperty").Thread("List")
                            For Each vAttribKey As String In .Key
                                With .Thread(vAttribKey)
                                    vHashtable.Add(.DataValue("0"), vAttribKey)
                                End With
                            Next
                        End With

                        For vRow As Integer = 0 To mForm.grdCssProperty.RowCount - 2
                            If vHashtable.ContainsKey(mForm.grdCssProperty(0, vRow).Value) Then
                                Dim vDeleteValue As String = ""

                                With CType(.DataReference("Ref"), DataClass).Thread("grdCssProperty").Thread("List").Thread(vHashtable(mForm.grdCssProperty(0, vRow).Value))
                                    ' An empty grid value clears the stored value in update mode
                                    ' and leaves it as it is in the other two modes.
                                    If mForm.grdCssProperty(1, vRow).Value Is Nothing Then
                                        If aUpdateMode = eUpdateMode.update Then
                                            .AddData("", "1")
                                        End If
                                    Else
                                        If aUpdateMode = eUpdateMode.update Then
                                            .AddData(mForm.grdCssProperty(1, vRow).Value, "1")
                                        ElseIf aUpdateMode = eUpdateMode.addValue Then
                                            If .DataValue("1") = "" Then
                                                .AddData(mForm.grdCssProperty(1, vRow).Value, "1")
                                            Else
                                                ' Appended with one space, so "1px" plus "solid"
                                                ' gives "1px solid".
                                                .AddData(.DataValue("1") & " " & mForm.grdCssProperty(1, vRow).Value, "1")
                                            End If
                                        ElseIf aUpdateMode = eUpdateMode.partialDelete Then
                                            Dim vEscape As String = Regex.Escape(mForm.grdCssProperty(1, vRow).Value)
                                            ' Removes only whole space-separated words equal to
                                            ' the grid value, along with one adjoining space; for
                                            ' example deleting "a" from "a b a c ab" leaves "b c
                                            ' ab".
                                            vDeleteValue = Regex.Replace(.DataValue("1"), "^(?:" & vEscape & "(?: |$))+| " & vEscape & "(?= |$)", "")
                                            .AddData(vDeleteValue, "1")
                                        End If
                                    End If

                                    If mForm.grdCssProperty(2, vRow).Value Is Nothing Then
                                        .AddData("False", "2")
                                    Else
                                        If aUpdateMode = eUpdateMode.partialDelete Then
                                            ' When nothing of the value is left, or the grid value
                                            ' was empty, the row's flag is set to "True", so it is
                                            ' shown as a comment.
                                            If vDeleteValue = "" Then
                                                .AddData("True", "2")
                                            Else
                                                .AddData(mForm.grdCssProperty(2, vRow).Value, "2")
                                            End If
                                        Else
                                            .AddData(mForm.grdCssProperty(2, vRow).Value, "2")
                                        End If
                                    End If
                                End With
                            Else
                                ' 新規データ
                                If aUpdateMode = eUpdateMode.update Then
                                    With CType(.DataReference("Ref"), DataClass).Thread("grdCssProperty").Thread("List")
                                        ' The list's Count becomes the new key, which is unused
                                        ' only while keys run 0 to Count-1, as DeleteAttribute
                                        ' keeps them.
                                        With .CreateThread(.Count)
                                            For vColumn As Integer = 0 To mForm.grdCssProperty.ColumnCount - 1
                                                If mForm.grdCssProperty(vColumn, vRow).Value Is Nothing Then
                                                    ' Empty cells are stored as "" except the flag
                                                    ' column, which defaults to "False".
                                                    .AddData(If(vColumn = 2, "False", ""), vColumn)
                                                Else
                                                    .AddData(mForm.grdCssProperty(vColumn, vRow).Value, vColumn)
                                                End If
                                            Next
                                        End With
                                    End With
                                End If
                            End If
                        Next
                    End If
                End With
            Next
        End With

        UpdateIdentList()
    End Sub


    Public Overrides Sub UpdateIdent()
        Dim vExistsFlg As Boolean = False
        With mWorkData
            For Each vKey As String In .Key
                With .Thread(vKey)
                    If mForm.lstIdent.CheckedIndices.Contains(.DataValue("Idx")) Then
                        ' Ref is the SelectorType node, so its Parent is the selector node that
                        ' holds both the text and the "i1" index entry.
                        With CType(.DataReference("Ref"), DataClass).Parent
                            ' The duplicate check runs only when the text really changes, so
                            ' applying the same name again is not reported.
                            If .Thread("SelectorType").Thread("txtSelector").DataValue("Text") <> mForm.txtSelector.Text Then
                                ' A name already present under the "Key" thread of the node that
                                ' the grandparent's "i1" entry refers to through CurrentRef is
                                ' skipped, and the rest of the checked selectors are still
                                ' processed.
                                If .Parent.Index("i1").DataReference("CurrentRef").thread("Key").Exists(mForm.txtSelector.Text) = True Then
                                    vExistsFlg = True
                                    Continue For
                                End If
                            End If

                            ' The old key is read before the text is overwritten, because
                            ' ChangeIndex needs it to find the index entry.
                            Dim vOldKey As String = .Thread("SelectorType").Thread("txtSelector").DataValue("Text")

                            .ChangeIndex("i1", vOldKey, mForm.txtSelector.Text)
                            .Thread("SelectorType").Thread("txtSelector").AddData(mForm.txtSelector.Text, "Text")
                        End With
                    End If
                End With
            Next
        End With

        UpdateIdentList()

        If vExistsFlg = True Then
            ' The message says that some selectors could not be replaced because a duplicate
            ' selector existed.
            mMsg.MessageOut("重複するセレクタがあったため、一部のセレクタは置換できませんでした。", "Err")
        End If
    End Sub

End Class
