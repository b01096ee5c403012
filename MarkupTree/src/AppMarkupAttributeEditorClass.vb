' Edits the markup tags of a document tree in bulk from one attribute-editor form. DispIdentList
' walks the tree from a start node and renders each tag as text. Every row that passes the text
' and level filters is recorded both in lstIdent and in mWorkData, with its list index, text,
' relative level and a reference to the tag node. The clear, delete, update and rename methods
' then act on the rows whose index is checked in lstIdent. They change the referenced nodes'
' attribute lists or tag name and finish with UpdateIdentList.
Imports System.Text.RegularExpressions
Imports MarkupTreeLib.BelvoRo.VB

Public Class AppMarkupAttributeEditorClass
    Inherits AppBaseAttributeEditorClass
    ''' <summary>
    ''' Shows only the markup panel, filled to the form, and hides the CSS panel. It then gives
    ''' grdMarkupProperty its columns and handlers and registers it as mAppProperty's grid.
    ''' </summary>
    Public Sub New(ByVal vForm As FormAttributeEditor, ByVal vTopNode As DataClass, ByVal vApp As AppApplicationInterface, ByVal vAppProperty As AppPropertyInterface)
        MyBase.New(vForm, vTopNode, vApp, vAppProperty)
        With mForm.PanelGeneric
            .Visible = True
            .Dock = DockStyle.Fill
        End With
        mForm.PanelCss.Visible = False
        mApp.SetGridViewColumn(mForm.grdMarkupProperty)
        ' Set once the columns exist: Mono's DataGridView fails adding columns to an auto-sized grid.
        mForm.grdMarkupProperty.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        mApp.IdentTextAddHandler(mForm.txtTag)
        mApp.PropertyClass.GridPropertyAddHandler(mForm.grdMarkupProperty)
        mAppProperty.GridProperty = mForm.grdMarkupProperty
    End Sub
    ''' <summary>
    ''' In this recursive walk a node adds at most one row, taken from its TagType thread or, only
    ''' when that is absent, its VirtualTagType thread. Its child threads are then visited whether
    ''' or not a row was added.
    ''' </summary>
    Public Overrides Sub DispIdentList(ByRef vData As DataClass, ByVal vTopLevelNo As Integer)
        'vDataはシンボルデータへの参照型
        Dim wTagValue As String
        Dim wTagCreate As New DataClass
        Dim wVirtualTagString As String = CType(mApp, AppMarkupApplicationClass).GetWriteSetting.Thread("txtVirtualTag").DataValue("Text")
        With vData
            Dim wTagKey As String = ""
            If .Exists("TagType") Or .Exists("VirtualTagType") Then
                Dim wHead As String
                Dim wFoot As String
                If .Exists("TagType") Then
                    wTagKey = "TagType"
                    wHead = "<"
                    wFoot = ">"
                Else
                    wTagKey = "VirtualTagType"
                    ' A virtual tag is shown as a comment: "<!--", the txtVirtualTag text from the
                    ' write settings, a space, the tag body, then " -->".
                    wHead = "<!--" & wVirtualTagString & " "
                    wFoot = " -->"
                End If
                With .Thread(wTagKey)
                    ' Pieces are added in order, the tag name first and then one per attribute
                    ' row, and the head and foot wrap them at the end.
                    wTagCreate.AddData(.Thread("txtTag").DataValue("Text"), "")
                    If .Exists("grdMarkupProperty") Then
                        With .Thread("grdMarkupProperty").Thread("List")
                            For Each wPropertyKey As String In .Key
                                With .Thread(wPropertyKey)
                                    ' Each attribute row holds the name in 0, the value in 1 and a
                                    ' True/False flag in 2. Name href with value x.html gives
                                    ' href="x.html", and no name with value v gives "v". Name
                                    ' hidden with no value gives hidden="" when the flag is
                                    ' "True", otherwise a bare hidden.
                                    If .DataValue("0").Length = 0 Then
                                        wTagCreate.AddData("""" & .DataValue("1") & """", "")
                                    ElseIf .DataValue("1").Length = 0 Then
                                        If .DataValue("2") = "True" Then
                                            wTagCreate.AddData(.DataValue("0") & "=""""", "")
                                        Else
                                            wTagCreate.AddData(.DataValue("0"), "")
                                        End If
                                    Else
                                        wTagCreate.AddData(.DataValue("0") & "=""" & .DataValue("1") & """", "")
                                    End If
                                End With
                            Next
                        End With
                    End If
                    wTagValue = wHead & wTagCreate.GetAllDataValue(" ") & wFoot
                    SetTargetLevelList()
                    ' A row is kept if the tag text contains txtTargetString, and an empty box
                    ' matches every tag because IndexOf of an empty string returns 0. The level
                    ' box must also be empty or mTargetLevelList must hold the relative level as a
                    ' string key. A tag at level 5 under a start node at level 3 needs key "2".
                    If wTagValue.IndexOf(mForm.txtTargetString.Text) <> -1 And (mForm.txtTargetLevel.Text = "" Or mTargetLevelList.ContainsKey(CStr(vData.Thread(wTagKey).LevelNo - vTopLevelNo))) Then
                        Dim wWork As DataClass = mWorkData.CreateThread("")
                        ' Idx is the list index returned by Add. The edit methods match it against
                        ' the checked indices, so the list and mWorkData must stay in step.
                        ' One object per row: Mono's CheckedListBox keeps check marks per item value,
                        ' so two equal texts such as <li> would share one mark.
                        Dim wItem As New ListBoxItemClass
                        wItem.Add(wTagValue, Nothing)
                        wWork.AddData(mForm.lstIdent.Items.Add(wItem, True), "Idx") 'ListBoxにタグを登録・インデックスを記録
                        wWork.AddData(wTagValue, "Tag")
                        ' Lv is the same relative level that the filter above tests.
                        wWork.AddData(vData.Thread(wTagKey).LevelNo - vTopLevelNo, "Lv")
                        wWork.AddReference(vData.Thread(wTagKey), "Ref")
                    End If
                End With
            End If
            For Each wKey As String In .Key
                ' The pattern is not anchored, so any thread key containing one of these words is
                ' descended, including VirtualTagType itself. That thread adds a row only if it
                ' holds a TagType or VirtualTagType of its own.
                If Regex.Match(wKey, "HtmlTag.*|VirtualTag.*|Script.*|Style.*|Top").Success And .DataType(wKey) = DataClass.eDataType.Thread Then
                    DispIdentList(.Thread(wKey), vTopLevelNo)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Empties the attribute list of every checked tag and leaves the tag name as it is.
    ''' </summary>
    Public Overrides Sub ClearAttribute()
        With mWorkData
            For Each wKey As String In .Key
                With .Thread(wKey)
                    If mForm.lstIdent.CheckedIndices.Contains(.DataValue("Idx")) Then
                        CType(.DataReference("Ref"), DataClass).Thread("grdMarkupProperty").Thread("List").Clear()
                    End If
                End With
            Next
        End With
        UpdateIdentList()
    End Sub
    Public Overrides Sub DeleteAttribute()
        With mWorkData
            For Each wKey As String In .Key
                With .Thread(wKey)
                    If mForm.lstIdent.CheckedIndices.Contains(.DataValue("Idx")) Then
                        ' Maps each attribute name to its key in the node's list; a node with two
                        ' attributes of the same name makes Hashtable.Add throw.
                        Dim wHash As New Hashtable
                        With CType(.DataReference("Ref"), DataClass).Thread("grdMarkupProperty").Thread("List")
                            For Each wListKey As String In .Key
                                With .Thread(wListKey)
                                    wHash.Add(.DataValue("0"), wListKey)
                                End With
                            Next
                        End With
                        ' The loop stops one short of RowCount, leaving out the grid's last row.
                        ' Each other grid row names an attribute to remove from this tag if the
                        ' tag has it.
                        For wRowNo As Integer = 0 To mForm.grdMarkupProperty.RowCount - 2
                            If wHash.ContainsKey(mForm.grdMarkupProperty.Item(0, wRowNo).Value) Then
                                ' A removal rebuilds the list: it is copied and cleared, the
                                ' matched entry is dropped from the copy, and the rest is written
                                ' back under keys 0, 1, 2 and so on. With href at 0, id at 1 and
                                ' class at 2, deleting id leaves href at 0 and class at 1. The
                                ' keys therefore stay 0 to Count-1, which the .Count key in
                                ' UpdateAttributeSub relies on.
                                Dim wClone As New DataClass
                                With CType(.DataReference("Ref"), DataClass).Thread("grdMarkupProperty").Thread("List")
                                    wClone.SetThread("List", .Clone(False, Nothing))
                                    .Clear()
                                End With
                                wClone.Thread("List").RemoveData(wHash(mForm.grdMarkupProperty.Item(0, wRowNo).Value))
                                wHash.Remove(mForm.grdMarkupProperty.Item(0, wRowNo).Value)
                                Dim wCnt As Integer = 0
                                With wClone.Thread("List")
                                    For Each wRemain As String In .Key
                                        CType(mWorkData.Thread(wKey).DataReference("Ref"), DataClass).Thread("grdMarkupProperty").Thread("List").SetThread(wCnt, .Thread(wRemain).Clone(False, Nothing))
                                        ' The name table follows the new keys.
                                        wHash(.Thread(wRemain).DataValue("0")) = CStr(wCnt)
                                        wCnt += 1
                                    Next
                                End With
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
    ''' Applies each grid row, by attribute name, to every checked tag in the given mode. A name the
    ''' tag already has is changed. A new name is added only in update mode, and addValue and
    ''' partialDelete skip it.
    ''' </summary>
    Private Sub UpdateAttributeSub(ByVal aUpdateMode As eUpdateMode)
        ' Focus moves to txtTag before the grid is read, which takes it off any grid cell being
        ' edited.
        mForm.txtTag.Focus()
        With mWorkData
            For Each wKey As String In .Key
                With .Thread(wKey)
                    If mForm.lstIdent.CheckedIndices.Contains(.DataValue("Idx")) Then
                        Dim wHash As New Hashtable
                        With CType(.DataReference("Ref"), DataClass).Thread("grdMarkupProperty").Thread("List")
                            For Each wListKey As String In .Key
                                With .Thread(wListKey)
                                    wHash.Add(.DataValue("0"), wListKey)
                                End With
                            Next
                        End With
                        For wRowNo As Integer = 0 To mForm.grdMarkupProperty.RowCount - 2
                            If wHash.ContainsKey(mForm.grdMarkupProperty.Item(0, wRowNo).Value) Then
                                With CType(.DataReference("Ref"), DataClass).Thread("grdMarkupProperty").Thread("List").Thread(wHash(mForm.grdMarkupProperty.Item(0, wRowNo).Value))
                                    Dim wDeleted As String = ""
                                    Dim wBefore As String = .DataValue("1")
                                    ' An empty value cell clears the value in update mode and
                                    ' leaves it unchanged in the other two modes.
                                    If mForm.grdMarkupProperty.Item(1, wRowNo).Value Is Nothing Then
                                        If aUpdateMode = eUpdateMode.update Then
                                            .AddData("", "1")
                                        End If
                                    Else
                                        If aUpdateMode = eUpdateMode.update Then
                                            .AddData(mForm.grdMarkupProperty.Item(1, wRowNo).Value, "1")
                                        ElseIf aUpdateMode = eUpdateMode.addValue Then
                                            If .DataValue("1") = "" Then
                                                .AddData(mForm.grdMarkupProperty.Item(1, wRowNo).Value, "1")
                                            Else
                                                ' addValue appends with one space, so "a b" plus "c"
                                                ' gives "a b c"; an empty existing value takes the
                                                ' cell text alone.
                                                .AddData(.DataValue("1") & " " & mForm.grdMarkupProperty.Item(1, wRowNo).Value, "1")
                                            End If
                                        ElseIf aUpdateMode = eUpdateMode.partialDelete Then
                                            Dim wTarget As String = Regex.Escape(mForm.grdMarkupProperty.Item(1, wRowNo).Value)
                                            ' The cell text is escaped so it matches literally,
                                            ' and only whole space-separated words are removed.
                                            ' From "a b c", deleting b gives "a c", deleting c
                                            ' gives "a b" and deleting a gives "b c". From "ab b",
                                            ' deleting b gives "ab".
                                            wDeleted = New Regex("^" & wTarget & "$| " & wTarget & "$|(?<=^| )" & wTarget & " ").Replace(.DataValue("1"), "")
                                            .AddData(wDeleted, "1")
                                        End If
                                    End If
                                    ' A missing flag cell stores "False" in every mode.
                                    If mForm.grdMarkupProperty.Item(2, wRowNo).Value Is Nothing Then
                                        .AddData("False", "2")
                                    Else
                                        If aUpdateMode = eUpdateMode.partialDelete Then
                                            ' When the delete leaves nothing of a value that
                                            ' had text, the flag is set so the attribute is
                                            ' written as name="" rather than as a bare name.
                                            If wDeleted = "" AndAlso wBefore <> "" Then
                                                .AddData("True", "2")
                                            Else
                                                .AddData(mForm.grdMarkupProperty.Item(2, wRowNo).Value, "2")
                                            End If
                                        Else
                                            .AddData(mForm.grdMarkupProperty.Item(2, wRowNo).Value, "2")
                                        End If
                                    End If
                                End With
                            ElseIf aUpdateMode = eUpdateMode.update Then
                                With CType(.DataReference("Ref"), DataClass).Thread("grdMarkupProperty").Thread("List")
                                    ' The new entry is keyed by the list's current count, so with
                                    ' entries at 0 and 1 it goes in as 2. An empty cell becomes
                                    ' "", except in the flag column, where it becomes "False".
                                    With .CreateThread(.Count)
                                        For wNo As Integer = 0 To mForm.grdMarkupProperty.ColumnCount - 1
                                            If mForm.grdMarkupProperty.Item(wNo, wRowNo).Value Is Nothing Then
                                                .AddData(If(wNo = 2, "False", ""), wNo)
                                            Else
                                                .AddData(mForm.grdMarkupProperty.Item(wNo, wRowNo).Value, wNo)
                                            End If
                                        Next
                                    End With
                                End With
                            End If
                        Next
                    End If
                End With
            Next
        End With
        UpdateIdentList()
    End Sub
    ''' <summary>
    ''' Renames each checked tag by writing txtTag's text into its txtTag node and leaves its
    ''' attributes alone.
    ''' </summary>
    Public Overrides Sub UpdateIdent()
        With mWorkData
            For Each wKey As String In .Key
                With .Thread(wKey)
                    If mForm.lstIdent.CheckedIndices.Contains(.DataValue("Idx")) Then
                        CType(.DataReference("Ref"), DataClass).Thread("txtTag").AddData(mForm.txtTag.Text, "Text")
                    End If
                End With
            Next
        End With
        UpdateIdentList()
    End Sub
End Class
