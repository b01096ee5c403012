' Runs the settings form's actions: context-menu commands on the settings tree, OK and Cancel,
' creation of new markup or CSS setting-type subtrees, and editing of three list views (empty
' elements, tree attributes, auto-select rules). Tree changes go through mTreeCtrl, which acts on
' both TreeView1 and the mSetting data tree. Before a structural change, the selected node's panel
' values are saved into mSetting. Afterwards, TreeViewSaveLoadClass either writes the tree back
' into mSetting or restores node expansion. OK validates the current panel, stores everything in
' mSetting, writes it to gIniFileName, and rebuilds gConfig from that file.
Option Explicit On

Imports MarkupTreeLib.BelvoRo.VB
Imports MarkupTreeLib.BelvoRo.VB.CommonLibClass
Imports MarkupTree.BelvoRo.VB
Partial Public Class FormSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatches on the late-bound Tag string of the clicked menu item. mContextMenu.TreeNode is
    ''' the node the menu was opened on, which may differ from TreeView1.SelectedNode. Tags
    ''' beginning with "CopySetting-" or "CssCopySetting-" are not matched by the Select Case and
    ''' are handled after it.
    ''' </summary>
    Private Sub ContextMenu_Click(
        ByVal sender As Object,
        ByVal e As System.EventArgs)
        Try
            ' Saved first because the commands below change the selection or remove nodes, and
            ' unsaved panel edits would otherwise be lost.
            mTreeCtrl.SavePanelOfSelectedNode(Me, mSetting, TreeView1.SelectedNode)

            Select Case sender.tag
                Case "Insert"
                    'タイプ別設定
                    AddSetting()
                Case "CssInsert"
                    'タイプ別設定
                    AddCssSetting()
                Case "Copy"
                    ' The duplicate is placed under the same parent as the original, then selected
                    ' and expanded.
                    TreeView1.SelectedNode = mTreeCtrl.CopyNode(mContextMenu.TreeNode, mContextMenu.TreeNode.Parent, mSetting)
                    TreeView1.SelectedNode.Expand()
                Case "Delete"
                    Dim mMsgString As String
                    ' A non-empty message means the node may not be deleted and is shown as an
                    ' error. An empty string allows removal of both the tree node and its data,
                    ' located by the node's full key path.
                    mMsgString = CheckUseSettingType(mContextMenu.TreeNode, mContextMenu.TreeNode.Text, "削除")
                    If mMsgString <> "" Then
                        mMsg.MessageOut(mMsgString, "Err")
                    Else
                        With mTreeCtrl : .RemoveNodeAndPanel(mSetting, .GetFullPathOfKey(mContextMenu.TreeNode)) : End With
                    End If
                Case "RenameWriteSetting"
                    ' BeginEdit only works while LabelEdit is True, so it is switched on just
                    ' before the edit starts.
                    TreeView1.LabelEdit = True
                    mContextMenu.TreeNode.BeginEdit()
                Case "Up"
                    Dim mUpNode As TreeNode
                    Dim mDownNode As TreeNode

                    mUpNode = mContextMenu.TreeNode
                    ' mUpNode is the clicked node and mDownNode its previous sibling; the names
                    ' describe their positions after the swap.
                    mDownNode = mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index - 1)

                    'ノード入れ替え
                    Dim mSaveLoad As TreeViewSaveLoadClass
                    ' Expansion state of both subtrees is recorded before SwapNode and reapplied
                    ' afterwards. The two entries with the same Names are then swapped in the
                    ' parent's data thread, so the data order matches the view.
                    mSaveLoad = New TreeViewSaveLoadClass(TreeView1)

                    'Nodeの開閉情報を保留
                    mSaveLoad.SaveTreeViewExpanded(mUpNode.Nodes)
                    mSaveLoad.SaveTreeViewExpanded(mDownNode.Nodes)

                    '入れ替え
                    mTreeCtrl.SwapNode(mUpNode, mDownNode)

                    'Nodeの開閉情報を復帰
                    mSaveLoad.LoadTreeViewExpanded()

                    'データツリー入れ替え
                    mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(mUpNode.Parent)).SwapData(mUpNode.Name, mDownNode.Name)
                Case "Down"
                    Dim mUpNode As TreeNode
                    Dim mDownNode As TreeNode

                    mUpNode = mContextMenu.TreeNode
                    ' Same sequence as "Up", but with the next sibling, so the clicked node moves
                    ' one place down.
                    mDownNode = mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index + 1)

                    'ノード入れ替え
                    Dim mSaveLoad As TreeViewSaveLoadClass
                    mSaveLoad = New TreeViewSaveLoadClass(TreeView1)

                    'Nodeの開閉情報を保留
                    mSaveLoad.SaveTreeViewExpanded(mUpNode.Nodes)
                    mSaveLoad.SaveTreeViewExpanded(mDownNode.Nodes)

                    '入れ替え
                    mTreeCtrl.SwapNode(mUpNode, mDownNode)

                    'Nodeの開閉情報を復帰
                    mSaveLoad.LoadTreeViewExpanded()

                    'データツリー入れ替え
                    mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(mUpNode.Parent)).SwapData(mUpNode.Name, mDownNode.Name)
            End Select

            ' IndexOf = 0 means the tag starts with that prefix. For "CssCopySetting-A",
            ' IndexOf("CopySetting-") is 3, not 0, so the test at the next branch selects the CSS
            ' list path.
            If sender.tag.ToString.IndexOf("CopySetting-") = 0 Or sender.tag.ToString.IndexOf("CssCopySetting-") = 0 Then
                Dim mDataPath As String
                If sender.tag.ToString.IndexOf("CopySetting-") = 0 Then
                    mDataPath = "\Home\Markup\SettingTypeList\"
                Else
                    mDataPath = "\Home\Css\SettingTypeList\"
                End If

                ' The leading ".+" in the pattern is greedy, so the capture group holds the text
                ' after the last hyphen: "CopySetting-X-Y" yields "Y". That text is matched
                ' against a setting type's display Text.
                Dim mCopy As DataClass = GetSettingTypeThread(mDataPath, GetStringWithRegEx(sender.tag, ".+-(.+)"))
                ' Nothing here means no setting type under that list has that Text, and the
                ' command does nothing.
                If Not mCopy Is Nothing Then
                    With mTreeCtrl
                        Dim mMsgString As String
                        Dim mTreeType%
                        mMsgString = ""
                        ' The clicked node's Tag picks which child is copied. mTreeType (0 tree
                        ' setting, 1 word, 2 write setting) goes to CopyInsertNode, and mMsgString
                        ' is reused as the child key. For an unlisted tag, mMsgString stays "" and
                        ' mTreeType stays 0.
                        Select Case mContextMenu.TreeNode.Tag
                            Case "TreeSettingType" : mTreeType = 0 : mMsgString = "TreeSetting"
                            Case "WordType" : mTreeType = 1 : mMsgString = "Word"
                            Case "WriteSettingType" : mTreeType = 2 : mMsgString = "WriteSetting"
                            Case "CssTreeSettingType" : mTreeType = 0 : mMsgString = "CssTreeSetting"
                            Case "CssWordType" : mTreeType = 1 : mMsgString = "CssWord"
                            Case "CssWriteSettingType" : mTreeType = 2 : mMsgString = "CssWriteSetting"
                        End Select

                        'すでに存在している場合には、消しておく
                        If mCopy.Exists(mMsgString) Then
                            ' The child thread is mapped to a tree path, then to a node, then to
                            ' that node's key path, which RemoveNodeAndPanel uses to drop both the
                            ' node and its data.
                            .RemoveNodeAndPanel(mSetting, .GetFullPathOfKey(.GetNodeFromPath(.GetTreeNodeFullPathFromThread(mCopy.Thread(mMsgString)))))
                        End If

                        ' The source setting-type node is found through the same
                        ' thread-to-path-to-node mapping. The copy inserted relative to the
                        ' clicked node becomes the selection and is expanded.
                        TreeView1.SelectedNode = .CopyInsertNode(mContextMenu.TreeNode, .GetNodeFromPath(.GetTreeNodeFullPathFromThread(mCopy)), mTreeType, mSetting)
                        TreeView1.SelectedNode.Expand()
                    End With
                End If
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Scans only the direct child threads of vPath. Returns the first whose Tag marks a markup or
    ''' CSS setting type and whose "Text" equals vName, or Nothing if none matches.
    ''' </summary>
    Private Function GetSettingTypeThread(ByVal vPath As String, ByVal vName As String) As DataClass
        With mSetting.ThreadOfPath(vPath)
            For Each mKey As String In .Key
                If .DataType(mKey) = DataClass.eDataType.Thread Then
                    With .Thread(mKey)
                        If (.Exists("Tag") AndAlso .DataValue("Tag") = "SettingTypeType" Or .DataValue("Tag") = "CssSettingTypeType") AndAlso vName = .DataValue("Text") Then
                            ' Same thread as the current With target, fetched again by path and
                            ' key.
                            Return mSetting.ThreadOfPath(vPath).Thread(mKey)
                        End If
                    End With
                End If
            Next
        End With
        Return Nothing
    End Function
    ''' <summary>
    ''' The order matters. If the current panel fails validation, focus moves to the faulty control
    ''' and the form stays open. Otherwise the tree and panel go into mSetting, mSetting is written
    ''' out, and gConfig is rebuilt.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim mSaveLoad As TreeViewSaveLoadClass
        Try
            ' A False result means the current panel has an error, so nothing below runs.
            If CheckErrorOfPanelControl(CStr(TreeView1.SelectedNode.Tag)) = False Then
                mTreeCtrl.ErrorFocus()
                Exit Sub
            End If

            'ツリーの保存
            mSaveLoad = New TreeViewSaveLoadClass(TreeView1)
            ' With TreeData set, Save writes the tree's structure and order into mSetting.
            mSaveLoad.TreeData = mSetting
            mSaveLoad.Save()

            '現在のパネルの値を保存
            mTreeCtrl.SavePanelOfSelectedNode(Me, mSetting, TreeView1.SelectedNode)

            '保存してない場合には、すべて保存
            Dim mDataSaveLoad As DataSaveLoadClass = New DataSaveLoadClass()
            ' Writes the whole of mSetting to the settings file, using the same "config" argument
            ' the reload below uses.
            mDataSaveLoad.SaveXml(mSetting, gIniFileName, "config")

            'gConfigを作り直す
            gConfig.Clear()
            mDataSaveLoad = New DataSaveLoadClass()
            ' gConfig is filled from the file just written rather than from mSetting, so it holds
            ' exactly what was saved.
            mDataSaveLoad.LoadXml(gConfig, gIniFileName, "config")

            DialogResult = DialogResult.OK
            Me.Close()
            ' The global reference to this form is cleared once the form is closed.
            gFormSetting = Nothing
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' Nothing is written and gConfig is untouched, so edits held only in mSetting are
            ' discarded with the form.
            Me.Close()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnAddWriteSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSetting.Click
        Try
            ' The kind of subtree depends on the selected node's parent Text: "マークアップ設定" gives a
            ' markup setting type, and any other text gives a CSS one. With a root node selected,
            ' Parent is Nothing, and the exception is reported through ErrorMessage.
            If TreeView1.SelectedNode.Parent.Text = "マークアップ設定" Then
                AddSetting()
            Else
                AddCssSetting()
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds a setting-type node under the selected node, with tree-setting, word and write-setting
    ''' children, then stores the new structure in mSetting. GetUniqueTextOfNo supplies a label that
    ''' does not repeat a sibling's text.
    ''' </summary>
    Private Sub AddSetting()
        With mTreeCtrl
            Dim mSettingTypeSettingNode As TreeNode
            Dim mTreeSettingNode As TreeNode

            'タイプ別設定
            mSettingTypeSettingNode = .AddNode(TreeView1.SelectedNode.Nodes, _
                                               "SettingType", _
                                               .GetUniqueTextOfNo(TreeView1.SelectedNode.Nodes, "タイプ別設定"), _
                                               "SettingType")
            ' Children are added through mSettingTypeSettingNode.Nodes rather than through
            ' SelectedNode. The selection changes here only so each new node's panel is visited.
            TreeView1.SelectedNode = mSettingTypeSettingNode
            'タイプ別設定のなかに、ツリー設定を作成
            mTreeSettingNode = .AddNode(mSettingTypeSettingNode.Nodes, _
                                        "TreeSetting", _
                                        .GetUniqueTextOfNo(mSettingTypeSettingNode.Nodes, "ツリー設定"), _
                                        "TreeSetting")
            '単語設定
            TreeView1.SelectedNode = .AddNode(mSettingTypeSettingNode.Nodes, _
                                              "Word", _
                                              .GetUniqueTextOfNo(mSettingTypeSettingNode.Nodes, "単語設定"), _
                                              "Word")
            '入出力設定
            TreeView1.SelectedNode = .AddNode(mSettingTypeSettingNode.Nodes, _
                                              "WriteSetting", _
                                              .GetUniqueTextOfNo(mSettingTypeSettingNode.Nodes, "入出力設定"), _
                                              "WriteSetting")
            ' Each new node is selected once, so that its panel's defaults are stored when it is
            ' left. The tree-setting child ends up selected.
            TreeView1.SelectedNode = mTreeSettingNode
        End With

        'ツリーの保存
        Dim mSaveLoad As TreeViewSaveLoadClass
        ' Without this save, the new nodes would exist only in the view and not in mSetting.
        mSaveLoad = New TreeViewSaveLoadClass(TreeView1)
        mSaveLoad.TreeData = mSetting
        mSaveLoad.Save()
    End Sub
    ''' <summary>
    ''' Mirrors AddSetting with the Css tags and CSS labels, so the new subtree is recognised as a
    ''' CSS setting type.
    ''' </summary>
    Private Sub AddCssSetting()
        With mTreeCtrl
            Dim mSettingTypeSettingNode As TreeNode
            Dim mTreeSettingNode As TreeNode

            'タイプ別設定
            mSettingTypeSettingNode = .AddNode(TreeView1.SelectedNode.Nodes, _
                                               "CssSettingType", _
                                               .GetUniqueTextOfNo(TreeView1.SelectedNode.Nodes, "タイプ別設定"), _
                                               "CssSettingType")
            TreeView1.SelectedNode = mSettingTypeSettingNode
            'タイプ別設定のなかに、ツリー設定を作成
            mTreeSettingNode = .AddNode(mSettingTypeSettingNode.Nodes, _
                                         "CssTreeSetting", _
                                         .GetUniqueTextOfNo(mSettingTypeSettingNode.Nodes, "CSSツリー設定"), _
                                         "CssTreeSetting")
            '単語設定
            TreeView1.SelectedNode = .AddNode(mSettingTypeSettingNode.Nodes, _
                                              "CssWord", _
                                              .GetUniqueTextOfNo(mSettingTypeSettingNode.Nodes, "CSS単語設定"), _
                                              "CssWord")
            '入出力設定
            TreeView1.SelectedNode = .AddNode(mSettingTypeSettingNode.Nodes, _
                                              "CssWriteSetting", _
                                              .GetUniqueTextOfNo(mSettingTypeSettingNode.Nodes, "CSS入出力設定"), _
                                              "CssWriteSetting")
            ' The CSS tree-setting child is left selected after each new node has been visited
            ' once.
            TreeView1.SelectedNode = mTreeSettingNode
        End With

        'ツリーの保存
        Dim mSaveLoad As TreeViewSaveLoadClass
        mSaveLoad = New TreeViewSaveLoadClass(TreeView1)
        mSaveLoad.TreeData = mSetting
        mSaveLoad.Save()
    End Sub

    ''' <summary>
    ''' Entries are keyed by the upper-cased tag, so "br" and "BR" are the same entry. For an
    ''' existing entry, confirming the overwrite changes only its "EmptyElement" column; declining
    ''' leaves it as it is.
    ''' </summary>
    Private Sub btnAddEmptyElement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddEmptyElement.Click
        Try
            With txtEmptyElementTag
                If .Text = "" Then
                    mMsg.MessageOut("要素が入力されていません。", "Err")
                    .Focus() : .SelectAll()
                    Exit Sub
                End If
            End With

            ' ContainsKey matches the item Name, which is set to the same upper-cased text when an
            ' item is added below.
            If livEmptyElementList.Items.ContainsKey(txtEmptyElementTag.Text.ToUpper) Then
                If QuestionBox("同一の要素が存在します。上書きしますか？") = True Then
                    With livEmptyElementList.Items(txtEmptyElementTag.Text.ToUpper)
                        If chkEmptyElementClose.Checked = True Then
                            .SubItems.Item("EmptyElement").Text = "有効"
                        Else
                            .SubItems.Item("EmptyElement").Text = "無効"
                        End If
                    End With
                Else
                    Exit Sub
                End If
            Else
                With livEmptyElementList.Items.Add(txtEmptyElementTag.Text.ToUpper)
                    ' The item Name is what makes later ContainsKey and indexer lookups find this
                    ' entry.
                    .Name = txtEmptyElementTag.Text.ToUpper
                    If chkEmptyElementClose.Checked = True Then
                        ' The sub-item is named so the selection handler can read it by
                        ' "EmptyElement" rather than by position.
                        .SubItems.Add("有効").Name = "EmptyElement"
                    Else
                        .SubItems.Add("無効").Name = "EmptyElement"
                    End If
                End With
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' mIdx ends as the index of the last selected item removed, and the item now at that index is
    ''' then selected. Example: with five items, removing index 4 leaves Count 4, so item 3 is
    ''' selected; removing index 1 selects the former index 2.
    ''' </summary>
    Private Sub btnDelEmptyElement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelEmptyElement.Click
        Try
            Dim mIdx%
            With livEmptyElementList
                For Each mItem As ListViewItem In .SelectedItems
                    mIdx = mItem.Index
                    .Items.Remove(mItem)
                Next

                '選択状態にする
                If .Items.Count - 1 >= mIdx Then
                    .Items(mIdx).Selected = True
                ElseIf .Items.Count > 0 Then
                    .Items(.Items.Count - 1).Selected = True
                End If
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    Private Sub livEmptyElementList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles livEmptyElementList.KeyUp
        If e.KeyCode = Keys.Delete Then
            ' Reuses the button handler, which does not read sender or e, so passing Nothing is
            ' fine.
            btnDelEmptyElement_Click(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Loads the selected entry back into the editors. With several items selected, the last one
    ''' wins. Any value other than "無効" counts as enabled.
    ''' </summary>
    Private Sub livEmptyElementList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles livEmptyElementList.SelectedIndexChanged
        Try
            With livEmptyElementList
                For Each mItem As ListViewItem In .SelectedItems
                    txtEmptyElementTag.Text = mItem.Text
                    If mItem.SubItems.Item("EmptyElement").Text = "無効" Then
                        chkEmptyElementClose.Checked = False
                    Else
                        chkEmptyElementClose.Checked = True
                    End If
                Next
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every selected attribute entry. Unlike the empty-element list, no other item is
    ''' selected afterwards.
    ''' </summary>
    Private Sub btnDelTreeAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelTreeAttribute.Click
        Try
            With livTreeAttributeList
                For Each mItem As ListViewItem In .SelectedItems
                    .Items.Remove(mItem)
                Next
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as empty elements: names are upper-cased into the key, and an overwrite
    ''' replaces only the "AttributeCondition" column. An empty condition is accepted.
    ''' </summary>
    Private Sub btnAddTreeAttribute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTreeAttribute.Click
        Try
            With txtTreeAttributeName
                If .Text = "" Then
                    mMsg.MessageOut("属性が入力されていません。", "Err")
                    .Focus() : .SelectAll()
                    Exit Sub
                End If
            End With

            If livTreeAttributeList.Items.ContainsKey(txtTreeAttributeName.Text.ToUpper) Then
                If QuestionBox("同一の属性が存在します。上書きしますか？") = True Then
                    With livTreeAttributeList.Items(txtTreeAttributeName.Text.ToUpper)
                        .SubItems.Item("AttributeCondition").Text = txtTreeAttributeCondition.Text
                    End With
                Else
                    Exit Sub
                End If
            Else
                With livTreeAttributeList.Items.Add(txtTreeAttributeName.Text.ToUpper)
                    .Name = txtTreeAttributeName.Text.ToUpper
                    .SubItems.Add(txtTreeAttributeCondition.Text).Name = "AttributeCondition"
                End With
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the selected entry's name and condition into the editors; with several items
    ''' selected, the last one wins.
    ''' </summary>
    Private Sub livTreeAttributeList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles livTreeAttributeList.SelectedIndexChanged
        Try
            With livTreeAttributeList
                For Each mItem As ListViewItem In .SelectedItems
                    txtTreeAttributeName.Text = mItem.Text
                    txtTreeAttributeCondition.Text = mItem.SubItems.Item("AttributeCondition").Text
                Next
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnSettingTypeAutoSelectDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSettingTypeAutoSelectDelete.Click
        Try
            With livSettingTypeAutoSelectList
                For Each mItem As ListViewItem In .SelectedItems
                    .Items.Remove(mItem)
                Next
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Setting chkSettingTypeSearchRegexp here also raises its CheckedChanged handler, which
    ''' enables or disables the ignore-case box to match. "区別しない" maps to a checked ignore-case box.
    ''' </summary>
    Private Sub livSettingTypeAutoSelectList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles livSettingTypeAutoSelectList.SelectedIndexChanged
        Try
            With livSettingTypeAutoSelectList
                For Each mItem As ListViewItem In .SelectedItems
                    cboSettingTypeSearchSettingType.Text = mItem.SubItems.Item("SearchSettingType").Text
                    cboSettingTypeSearchTarget.Text = mItem.SubItems.Item("SearchTarget").Text
                    txtSettingTypeSearchString.Text = mItem.SubItems.Item("SearchString").Text
                    If mItem.SubItems.Item("SearchRegexp").Text = "有効" Then
                        chkSettingTypeSearchRegexp.Checked = True
                    Else
                        chkSettingTypeSearchRegexp.Checked = False
                    End If
                    If mItem.SubItems.Item("SearchIgnoreCase").Text = "区別しない" Then
                        chkSettingTypeSearchIgnoreCase.Checked = True
                    Else
                        chkSettingTypeSearchIgnoreCase.Checked = False
                    End If
                Next
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other lists, rules are never overwritten. Each rule gets a fresh key made from
    ''' the setting-type text and a counter, so identical conditions can coexist.
    ''' </summary>
    Private Sub btnSettingTypeAutoSelectAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSettingTypeAutoSelectAdd.Click
        Try
            With txtSettingTypeSearchString
                If .Text = "" Then
                    mMsg.MessageOut("条件が入力されていません。", "Err")
                    .Focus() : .SelectAll()
                    Exit Sub
                End If
            End With

            Dim mNo% = 1
            ' Example: for setting type "標準" the first key tried is "標準01"; if that exists, the
            ' loop tries "標準02", and so on. Format with "00" pads to two digits, and 100 becomes
            ' "100".
            Dim mNewKey$ = cboSettingTypeSearchSettingType.Text & Format(mNo, "00")
            '同一キーがある場合には、別なキーを設定する
            Do While livSettingTypeAutoSelectList.Items.ContainsKey(mNewKey) = True
                mNo += 1
                mNewKey = cboSettingTypeSearchSettingType.Text & Format(mNo, "00")
            Loop

            With livSettingTypeAutoSelectList.Items.Add(mNewKey)
                .Name = mNewKey
                ' Each column is named so livSettingTypeAutoSelectList_SelectedIndexChanged can
                ' read it by name.
                .SubItems.Add(cboSettingTypeSearchSettingType.Text).Name = "SearchSettingType"
                .SubItems.Add(cboSettingTypeSearchTarget.Text).Name = "SearchTarget"
                .SubItems.Add(txtSettingTypeSearchString.Text).Name = "SearchString"
                If chkSettingTypeSearchRegexp.Checked Then
                    .SubItems.Add("有効").Name = "SearchRegexp"
                Else
                    .SubItems.Add("無効").Name = "SearchRegexp"
                End If
                If chkSettingTypeSearchIgnoreCase.Checked Then
                    .SubItems.Add("区別しない").Name = "SearchIgnoreCase"
                Else
                    .SubItems.Add("区別する").Name = "SearchIgnoreCase"
                End If
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnSettingTypeAutoSelectUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSettingTypeAutoSelectUp.Click
        Try
            ' The list order can be changed only through these mTreeCtrl helpers; new rules are
            ' always appended at the end.
            mTreeCtrl.ListViewItemUp(livSettingTypeAutoSelectList)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnSettingTypeAutoSelectDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSettingTypeAutoSelectDown.Click
        Try
            mTreeCtrl.ListViewItemDown(livSettingTypeAutoSelectList)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub chkSettingTypeSearchRegexp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSettingTypeSearchRegexp.CheckedChanged
        Try
            ' The ignore-case box is usable only while the regex box is checked. Its Checked value
            ' is kept and stored either way.
            If chkSettingTypeSearchRegexp.Checked Then
                chkSettingTypeSearchIgnoreCase.Enabled = True
            Else
                chkSettingTypeSearchIgnoreCase.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills vComboBox with the Text of each setting-type child thread under vPath, using the Text
    ''' as both key and value. If the path is missing or has no matches, a single "標準" entry is
    ''' added, so the combo is never left empty.
    ''' </summary>
    Private Sub SetTypeSettingList(ByVal vPath As String, ByVal vComboBox As ComboBox)
        '設定種別のリストをセットする
        Dim mList As ArrayList = New ArrayList
        With mSetting
            If .ExistsOfPath(vPath) = True Then
                With .ThreadOfPath(vPath)
                    For Each mKey As String In .Key
                        If .DataType(mKey) = DataClass.eDataType.Thread Then
                            With .Thread(mKey)
                                ' Only threads with a setting-type Tag become choices; other child
                                ' threads and plain values under vPath are skipped.
                                If (.Exists("Tag") AndAlso .DataValue("Tag") = "SettingTypeType" Or .DataValue("Tag") = "CssSettingTypeType") Then
                                    mList.Add(New KeyValuePair(Of String, String)(.DataValue("Text"), .DataValue("Text")))
                                End If
                            End With
                        End If
                    Next
                End With
            End If

            '一つもない場合には、標準を追加しておく
            If mList.Count = 0 Then
                mList.Add(New KeyValuePair(Of String, String)("標準", "標準"))
            End If
            ' The list is bound as KeyValuePair items, so "Value" and "Key" name the pair's
            ' properties for display and value.
            vComboBox.DataSource = mList
            vComboBox.DisplayMember = "Value"
            vComboBox.ValueMember = "Key"
        End With
        With vComboBox
            ' Given the fallback entry, the bound list always has at least one item, so the first
            ' entry ends up selected.
            If .Items.Count > 0 Then
                .SelectedIndex = 0
            End If
        End With
    End Sub
End Class
