' Fills a settings form's panels with default values, validates the panel being left whenever the
' settings tree changes selection, and handles renaming and right-click menus on that tree. Each
' InitializeControlOn… method resets one panel and rebuilds its list view columns from scratch.
' TreeView1_BeforeSelect validates the previously shown panel by its node tag and lets mTreeCtrl
' switch panels only when that check passes. Each ErrorCheckOf… function records the offending
' text box, or Nothing, in mTreeCtrl.ControlOfError. Label edits are checked for duplicate names
' before being saved with mSetting, and each right-click builds a fresh context menu chosen by the
' node's tag.
Imports MarkupTreeLib.BelvoRo.VB

Partial Public Class FormSetting
    Inherits System.Windows.Forms.Form

#Region "ControlInitialize"
    ''' <summary>
    ''' Resets the CSS colour panel. Clear removes both the items and the columns of the list view,
    ''' so the two headers are added again on each call without duplicates piling up. The 17
    ''' AddColorItem calls then refill the rows in a fixed order, each with a target label and a
    ''' default colour value written as six hex digits.
    ''' </summary>
    Private Sub InitializeControlOnCssSettingTypeType(ByRef vNode As TreeNode)
        livCssColorList.Clear()
        With livCssColorList.Columns.Add("対象")
            .Name = "HeaderColorTarget"
            .Width = 150
            .TextAlign = HorizontalAlignment.Left
        End With
        With livCssColorList.Columns.Add("カラー")
            .Name = "HeaderTargetColor"
            .Width = 80
            .TextAlign = HorizontalAlignment.Left
        End With
        AddColorItem(livCssColorList, "ツリーの背景", "FFFFFF")
        AddColorItem(livCssColorList, "ツリーのトップノード", "000000")
        AddColorItem(livCssColorList, "ツリーのセレクタノード", "000000")
        AddColorItem(livCssColorList, "ツリーのコメントノード", "000000")
        AddColorItem(livCssColorList, "ツリーの解析除外文字ノード", "000000")
        AddColorItem(livCssColorList, "ツリーの@ルールノード", "000000")
        AddColorItem(livCssColorList, "グリッドの背景", "CCCCCC")
        AddColorItem(livCssColorList, "グリッドの偶数行", "FFFFFF")
        AddColorItem(livCssColorList, "グリッドの奇数行", "CCFFCC")
        AddColorItem(livCssColorList, "セレクタの背景", "FFFFFF")
        AddColorItem(livCssColorList, "セレクタの文字", "000000")
        AddColorItem(livCssColorList, "コメントの背景", "FFFFFF")
        AddColorItem(livCssColorList, "コメントの文字", "000000")
        AddColorItem(livCssColorList, "解析除外文字の背景", "FFFFFF")
        AddColorItem(livCssColorList, "解析除外文字の文字", "000000")
        AddColorItem(livCssColorList, "@ルールの背景", "FFFFFF")
        AddColorItem(livCssColorList, "@ルールの文字", "000000")
    End Sub

    ''' <summary>
    ''' Resets the tree-display panel. The attribute input boxes are emptied, and the attribute list
    ''' is cleared of items and columns and rebuilt with a name column and a regular-expression
    ''' condition column. Insert-focus is unchecked and the display length goes back to 50, which
    ''' satisfies the at-least-1 rule in ErrorCheckOfTreeSettingType.
    ''' </summary>
    Private Sub InitializeControlOnTreeSettingType(ByRef vNode As TreeNode)
        txtTreeAttributeCondition.Text = ""
        txtTreeAttributeName.Text = ""
        With livTreeAttributeList
            .Clear()
            With .Columns.Add("属性名")
                .Name = "AttributeName"
                .Width = 170
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("条件(正規表現)")
                .Name = "AttributeCondition"
                .Width = 180
                .TextAlign = HorizontalAlignment.Left
            End With
        End With
        chkTreeInsertFocus.Checked = False
        txtTreeDispLength.Text = CStr(50)
    End Sub

    ''' <summary>
    ''' Restores the default word-tag texts and leaves both of their check boxes unchecked.
    ''' </summary>
    Private Sub InitializeControlOnWordType(vNode As TreeNode)
        txtTagOfWord.Text = "#MarkupTree #Tag"
        txtPropertyOfWord.Text = "#MarkupTree #TagAttribute"
        chkTagOfWord.Checked = False
        chkPropertyOfWord.Checked = False
    End Sub

    ''' <summary>
    ''' Resets the writing panel. In each radio group one button is set True and the others False
    ''' explicitly, so the group's state never depends on what was checked before. The defaults are
    ''' an indent of 2 with spaces, the virtual tag enabled with its text, and lower-case tags.
    ''' </summary>
    Private Sub InitializeControlOnWriteSettingType(ByRef vNode As TreeNode)
        txtIndentLength.Text = "2"
        rdoIndentTab.Checked = False
        rdoIndentSpace.Checked = True
        rdoEmptyElementList.Checked = True
        rdoEmptyElementSlash.Checked = False
        chkVirtualTag.Checked = True
        txtVirtualTag.Text = "#tag"
        rdoTagLowerCase.Checked = True
        rdoTagUpperCase.Checked = False
        rdoTagIgnoreCase.Checked = False
        ' The four list views below follow the same pattern: Clear drops items and columns, then
        ' the headers are recreated with fixed widths. The character-limit, level and
        ' match-condition columns are right-aligned.
        With livEmptyElementList
            .Clear()
            With .Columns.Add("要素")
                .Name = "HeaderTag"
                .Width = 250
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("/>で閉じる")
                .Name = "HeaderEmptyElement"
                .Width = 100
                .TextAlign = HorizontalAlignment.Left
            End With
        End With
        txtEmptyElementTag.Text = ""
        chkEmptyElementClose.Checked = True
        With livNotBreakList
            .Clear()
            With .Columns.Add("要素")
                .Name = "HeaderTag"
                .Width = 220
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("正規表現")
                .Name = "HeaderTagRegexp"
                .Width = 60
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("文字数条件")
                .Name = "HeaderTagLimit"
                .Width = 75
                .TextAlign = HorizontalAlignment.Right
            End With
        End With
        txtNotBreakTag.Text = ""
        chkNotBreakTagRegexp.Checked = False
        txtNotBreakTagLimit.Text = "0"
        txtNoEditTagList.Text = ""
        With livReadReplace
            .Clear()
            With .Columns.Add("対象文字列")
                .Name = "HeaderReplaceTarget"
                .Width = 60
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("置換文字列")
                .Name = "HeaderReplaceString"
                .Width = 60
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("置換対象")
                .Name = "HeaderReplaceTargetType"
                .Width = 60
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("上位要素の条件")
                .Name = "HeaderReplaceCondition"
                .Width = 75
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("対象レベル")
                .Name = "HeaderReplaceLevel"
                .Width = 65
                .TextAlign = HorizontalAlignment.Right
            End With
            With .Columns.Add("置換条件")
                .Name = "HeaderReplaceMatch"
                .Width = 65
                .TextAlign = HorizontalAlignment.Right
            End With
        End With
        txtReadReplaceTarget.Text = ""
        txtReadReplaceString.Text = ""
        txtReadReplaceCondition.Text = ""
        ' Read-replace defaults are level 999, the not-match radio selected and the text target
        ' (not the attribute) selected. The write-replace defaults below mirror these exactly.
        txtReadReplaceLevel.Text = "999"
        rdoReadReplaceMatch.Checked = False
        rdoReadReplaceNotMatch.Checked = True
        rdoReadReplaceTargetText.Checked = True
        rdoReadReplaceTargetAttribute.Checked = False
        With livWriteReplace
            .Clear()
            With .Columns.Add("対象文字列")
                .Name = "HeaderReplaceTarget"
                .Width = 60
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("置換文字列")
                .Name = "HeaderReplaceString"
                .Width = 60
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("置換対象")
                .Name = "HeaderReplaceTargetType"
                .Width = 60
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("上位要素の条件")
                .Name = "HeaderReplaceCondition"
                .Width = 75
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("対象レベル")
                .Name = "HeaderReplaceLevel"
                .Width = 65
                .TextAlign = HorizontalAlignment.Right
            End With
            With .Columns.Add("置換条件")
                .Name = "HeaderReplaceMatch"
                .Width = 65
                .TextAlign = HorizontalAlignment.Right
            End With
        End With
        txtWriteReplaceTarget.Text = ""
        txtWriteReplaceString.Text = ""
        txtWriteReplaceCondition.Text = ""
        txtWriteReplaceLevel.Text = "999"
        rdoWriteReplaceMatch.Checked = False
        rdoWriteReplaceNotMatch.Checked = True
        rdoWriteReplaceTargetText.Checked = True
        rdoWriteReplaceTargetAttribute.Checked = False
        ' The replace groups are shown only when the stored value Home > HomeType >
        ' chkHighLevelSetting > Checked in mSetting equals CStr(True), the text "True". Any other
        ' stored text hides both groups.
        If mSetting.Thread("Home").Thread("HomeType").Thread("chkHighLevelSetting").DataValue("Checked") = CStr(True) Then
            grpReadReplace.Visible = True
            grpWriteReplace.Visible = True
        Else
            grpReadReplace.Visible = False
            grpWriteReplace.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Restores the default start and end comment markers that delimit CSS text excluded from
    ''' parsing.
    ''' </summary>
    Private Sub InitializeControlOnCssType(ByRef vNode As TreeNode)
        txtCssExclusionStartString.Text = "/*hack-start*/"
        txtCssExclusionEndString.Text = "/*hack-end*/"
    End Sub

    ''' <summary>
    ''' A display length of 50 satisfies the at-least-1 rule in ErrorCheckOfCssTreeSettingType.
    ''' </summary>
    Private Sub InitializeControlOnCssTreeSettingType(ByRef vNode As TreeNode)
        chkCssTreeInsertFocus.Checked = False
        txtCssTreeDispLength.Text = CStr(50)
    End Sub

    Private Sub InitializeControlOnCssWordType(vNode As TreeNode)
        txtCssPropertyOfWord.Text = "#MarkupTree #CssProperty"
        chkCssPropertyOfWord.Checked = False
    End Sub

    ''' <summary>
    ''' The CSS indent defaults to 4 with spaces, unlike the 2 used for markup writing, and the
    ''' don't-output-empty-property box starts cleared.
    ''' </summary>
    Private Sub InitializeControlOnCssWriteSettingType(ByRef vNode As TreeNode)
        txtCssIndentLength.Text = "4"
        rdoCssIndentTab.Checked = False
        rdoCssIndentSpace.Checked = True
        chkCssDontOutEmptyProperty.Checked = False
    End Sub
#End Region

#Region "TreeNodeSelect"
    ''' <summary>
    ''' ノード選択時にコントロールに値の設定
    ''' </summary>
    Private Sub mTreeCtrl_eLoadAfter(ByVal vName As String, ByVal vNode As System.Windows.Forms.TreeNode) Handles mTreeCtrl.eLoadAfter
        Try
            ' Only three node kinds get post-load work, and any other vName falls through with
            ' nothing done. Exceptions from the handlers are caught here and reported through
            ' ErrorMessage.
            Select Case vName
                Case "HomeType"
                    Call LoadAfterOfHomeType(vNode)
                Case "SettingTypeType" '設定タイプタイプ
                    Call LoadAfterOfSettingTypeType(vNode)
                Case "CssSettingTypeType"
                    Call LoadAfterOfCssSettingTypeType(vNode)
            End Select
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks every row of the font list. Where gFontClass.ExistsFont rejects the font named in the
    ''' row's TargetFontName sub-item, that text is replaced with gFontClass.GetRecommendFontName.
    ''' </summary>
    Private Sub LoadAfterOfHomeType(ByRef vNode As TreeNode)
        Try
            With livFont
                For Each mListViewItem As System.Windows.Forms.ListViewItem In .Items
                    If gFontClass.ExistsFont(mListViewItem.SubItems("TargetFontName").Text) = False Then
                        mListViewItem.SubItems("TargetFontName").Text = gFontClass.GetRecommendFontName()
                    End If
                Next
            End With
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    Private Sub LoadAfterOfSettingTypeType(ByRef vNode As TreeNode)
    End Sub

    Private Sub LoadAfterOfCssSettingTypeType(ByRef vNode As TreeNode)
    End Sub
#End Region

#Region "ErrorCheck"
    ''' <summary>
    ''' Runs before the tree changes its selection. If a panel was shown before
    ''' (PreviousPanelFullPathKey is non-empty and its node is still found), that panel is validated
    ''' by its node's tag. On failure the selection is cancelled and mTreeCtrl.ErrorFocus is called
    ''' after the check has set ControlOfError. Only after validation passes does ChangePanel load
    ''' the panel for e.Node.
    ''' </summary>
    Private Sub TreeView1_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeSelect
        Try
            With mTreeCtrl
                If .PreviousPanelFullPathKey <> "" AndAlso .GetNode(.PreviousPanelFullPathKey) IsNot Nothing Then
                    If CheckErrorOfPanelControl(.GetNode(.PreviousPanelFullPathKey).Tag) = False Then
                        e.Cancel = True
                        mTreeCtrl.ErrorFocus()
                        Exit Sub
                    End If
                End If
            End With
            mTreeCtrl.ChangePanel(Me, e.Node, mSetting)
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' パネルコントロールのエラーをチェック
    ''' </summary>
    Private Function CheckErrorOfPanelControl(ByVal vName As String) As Boolean
        ' Dispatches on the node tag to the matching check. A tag not listed here returns the
        ' Boolean default, False.
        Select Case vName
            Case "HomeType"
                CheckErrorOfPanelControl = ErrorCheckOfHomeType()
            Case "SettingTypeListType"
                CheckErrorOfPanelControl = ErrorCheckOfSettingTypeListType()
            Case "SettingTypeType"
                CheckErrorOfPanelControl = ErrorCheckOfSettingTypeType()
            Case "CssSettingTypeType"
                CheckErrorOfPanelControl = ErrorCheckOfCssSettingTypeType()
            Case "WriteSettingType"
                CheckErrorOfPanelControl = ErrorCheckOfWriteSettingType()
            Case "TreeSettingType"
                CheckErrorOfPanelControl = ErrorCheckOfTreeSettingType()
            Case "WordType"
                CheckErrorOfPanelControl = ErrorCheckOfWordType()
            Case "MarkupType"
                CheckErrorOfPanelControl = ErrorCheckOfMarkupType()
            Case "CssType"
                CheckErrorOfPanelControl = ErrorCheckOfCssType()
            Case "CssWriteSettingType"
                CheckErrorOfPanelControl = ErrorCheckOfCssWriteSettingType()
            Case "CssWordType"
                CheckErrorOfPanelControl = ErrorCheckOfCssWordType()
            Case "CssTreeSettingType"
                CheckErrorOfPanelControl = ErrorCheckOfCssTreeSettingType()
        End Select
    End Function

    ''' <summary>
    ''' The only Home check is that the backup folder name is not empty. Text made only of spaces
    ''' passes, because only "" is tested.
    ''' </summary>
    Private Function ErrorCheckOfHomeType()
        Dim mBoolean As Boolean
        If txtBackupFolder.Text = "" Then
            Call mMsg.MessageOut("保存フォルダにフォルダ名を入力してください。", "Err", "")
            mTreeCtrl.ControlOfError = txtBackupFolder
            mBoolean = False
        Else
            mTreeCtrl.ControlOfError = Nothing
            mBoolean = True
        End If

        ErrorCheckOfHomeType = mBoolean
    End Function

    ''' <summary>
    ''' Panels with nothing to validate still clear ControlOfError, so no control left there by an
    ''' earlier failed check stays recorded.
    ''' </summary>
    Private Function ErrorCheckOfSettingTypeListType()
        mTreeCtrl.ControlOfError = Nothing
        ErrorCheckOfSettingTypeListType = True
    End Function

    Private Function ErrorCheckOfSettingTypeType()
        mTreeCtrl.ControlOfError = Nothing
        ErrorCheckOfSettingTypeType = True
    End Function

    Private Function ErrorCheckOfCssSettingTypeType()
        mTreeCtrl.ControlOfError = Nothing
        ErrorCheckOfCssSettingTypeType = True
    End Function

    Private Function ErrorCheckOfWriteSettingType() As Boolean
        With txtIndentLength
            ' IsNumeric runs first, so CInt only ever sees numeric text. CInt rounds, so "-0.4"
            ' becomes 0 and passes, while "-0.6" becomes -1 and fails. Text too large for an
            ' Integer makes CInt throw, and the exception reaches the caller's Try. Zero is
            ' allowed.
            If IsNumeric(.Text) = False Then
                Call mMsg.MessageOut("個数には数字を入力してください。", "Err", "")
                mTreeCtrl.ControlOfError = txtIndentLength
                ErrorCheckOfWriteSettingType = False
                Exit Function
            ElseIf CInt(.Text) < 0 Then
                Call mMsg.MessageOut("個数には0以上の数字を入力してください。", "Err", "")
                mTreeCtrl.ControlOfError = txtIndentLength
                ErrorCheckOfWriteSettingType = False
                Exit Function
            End If
        End With
        mTreeCtrl.ControlOfError = Nothing
        ErrorCheckOfWriteSettingType = True
    End Function

    Private Function ErrorCheckOfTreeSettingType() As Boolean
        With txtTreeDispLength
            If IsNumeric(.Text) = False Then
                Call mMsg.MessageOut("表示文字数には数字を入力してください。", "Err", "")
                mTreeCtrl.ControlOfError = txtTreeDispLength
                ErrorCheckOfTreeSettingType = False
                Exit Function
            ElseIf CInt(.Text) < 1 Then
                Call mMsg.MessageOut("表示文字数には1以上の数字を入力してください。", "Err", "")
                mTreeCtrl.ControlOfError = txtTreeDispLength
                ErrorCheckOfTreeSettingType = False
                Exit Function
            End If
        End With
        mTreeCtrl.ControlOfError = Nothing
        ErrorCheckOfTreeSettingType = True
    End Function

    Private Function ErrorCheckOfWordType() As Boolean
        mTreeCtrl.ControlOfError = Nothing
        ErrorCheckOfWordType = True
    End Function

    Private Function ErrorCheckOfMarkupType() As Boolean
        mTreeCtrl.ControlOfError = Nothing
        ErrorCheckOfMarkupType = True
    End Function

    Private Function ErrorCheckOfCssType() As Boolean
        mTreeCtrl.ControlOfError = Nothing
        ErrorCheckOfCssType = True
    End Function

    ''' <summary>
    ''' Mirrors ErrorCheckOfWriteSettingType for the CSS indent box, including the minimum of 0.
    ''' </summary>
    Private Function ErrorCheckOfCssWriteSettingType() As Boolean
        With txtCssIndentLength
            If IsNumeric(.Text) = False Then
                Call mMsg.MessageOut("個数には数字を入力してください。", "Err", "")
                mTreeCtrl.ControlOfError = txtCssIndentLength
                ErrorCheckOfCssWriteSettingType = False
                Exit Function
            ElseIf CInt(.Text) < 0 Then
                Call mMsg.MessageOut("個数には0以上の数字を入力してください。", "Err", "")
                mTreeCtrl.ControlOfError = txtCssIndentLength
                ErrorCheckOfCssWriteSettingType = False
                Exit Function
            End If
        End With
        mTreeCtrl.ControlOfError = Nothing
        ErrorCheckOfCssWriteSettingType = True
    End Function

    Private Function ErrorCheckOfCssWordType() As Boolean
        mTreeCtrl.ControlOfError = Nothing
        ErrorCheckOfCssWordType = True
    End Function

    ''' <summary>
    ''' Mirrors ErrorCheckOfTreeSettingType for the CSS display length, with a minimum of 1.
    ''' </summary>
    Private Function ErrorCheckOfCssTreeSettingType() As Boolean
        With txtCssTreeDispLength
            If IsNumeric(.Text) = False Then
                Call mMsg.MessageOut("表示文字数には数字を入力してください。", "Err", "")
                mTreeCtrl.ControlOfError = txtCssTreeDispLength
                ErrorCheckOfCssTreeSettingType = False
                Exit Function
            ElseIf CInt(.Text) < 1 Then
                Call mMsg.MessageOut("表示文字数には1以上の数字を入力してください。", "Err", "")
                mTreeCtrl.ControlOfError = txtCssTreeDispLength
                ErrorCheckOfCssTreeSettingType = False
                Exit Function
            End If
        End With
        mTreeCtrl.ControlOfError = Nothing
        ErrorCheckOfCssTreeSettingType = True
    End Function
#End Region

#Region "TreeEvent"
    'ノードの編集を終わった
    Private Sub TreeView1_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit
        Try
            ' A Nothing label means the edit ended without new text, so editing is simply switched
            ' off again.
            If e.Label Is Nothing Then
                TreeView1.LabelEdit = False
                Exit Sub
            End If

            ' The rename is refused when ExistsUniqueText returns True for the new label among the
            ' nodes that share the edited node's parent.
            If mTreeCtrl.ExistsUniqueText(e.Node.Parent.Nodes, e.Label) = True Then
                Call mMsg.MessageOut("既に使用されている名前です。", "Err", "")
                e.CancelEdit = True
            Else
                ' CheckUseSettingType receives the old name, since e.Node.Text still holds it at
                ' this point. It returns a non-empty message when the rename must be blocked; an
                ' empty string allows it.
                Dim mMsgText As String = CheckUseSettingType(e.Node, e.Node.Text, "変更")
                If mMsgText <> "" Then
                    e.CancelEdit = True
                    Call mMsg.MessageOut(mMsgText, "Err", "")
                Else
                    ' The new text is set here because the tree applies the label only after this
                    ' handler returns, and the save below is built on TreeView1.
                    e.Node.Text = e.Label
                    ' A save object is built on TreeView1 with mSetting as its data, and the
                    ' rename is saved at once by Save(Nothing).
                    Dim mTreeAndPanel As New TreeViewSaveLoadClass(TreeView1) With {.TreeData = mSetting}
                    Call mTreeAndPanel.Save(Nothing)
                End If
            End If

            ' LabelEdit is switched back off on both the refused and the accepted paths.
            TreeView1.LabelEdit = False
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' コンテキストメニュー作成
    ''' </summary>
    ''' <param name="sender">送り元のオブジェクト</param>
    ''' <param name="e">イベント情報</param>
    Private Sub TreeView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseClick
        Try
            ' Only right clicks act. The node under the cursor is selected first, and setting
            ' SelectedNode goes through the BeforeSelect validation. A click on empty space
            ' selects nothing and exits.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Me.TreeView1.SelectedNode = Me.TreeView1.GetNodeAt(e.X, e.Y)
                If Me.TreeView1.GetNodeAt(e.X, e.Y) Is Nothing Then Exit Sub
                Dim mTag As Object = TreeView1.GetNodeAt(e.X, e.Y).Tag
                ' Tag is a late-bound Object compared with strings. Three groups of tags pick the
                ' list, type or setting menu, and any other tag, including Nothing, exits without
                ' showing a menu.
                If mTag = "SettingTypeListType" Then
                    CreateContextMenuSettingTypeList(TreeView1.GetNodeAt(e.X, e.Y))
                ElseIf mTag = "SettingTypeType" OrElse mTag = "CssSettingTypeType" Then
                    CreateContextMenuSettingType(TreeView1.GetNodeAt(e.X, e.Y))
                ElseIf mTag = "TreeSettingType" OrElse mTag = "WordType" OrElse mTag = "WriteSettingType" OrElse mTag = "CssWordType" OrElse mTag = "CssWriteSettingType" OrElse mTag = "CssTreeSettingType" Then
                    CreateContextMenuSetting(TreeView1.GetNodeAt(e.X, e.Y))
                Else
                    Exit Sub
                End If
                ' The menu opens at the click point, relative to the tree.
                mContextMenu.ContextMenuStrip.Show(Me.TreeView1, New Point(e.X, e.Y))
            End If
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each menu builder first discards the previous menu with AllClear, then creates an
    ''' AppSettingMenuClass bound to this form, the clicked node and mSetting. Every item it adds is
    ''' wired to ContextMenu_Click through the dClick delegate. This builder adds the items for the
    ''' setting-type list node.
    ''' </summary>
    Private Sub CreateContextMenuSettingTypeList(vTreeNode As TreeNode)
        Dim mContextMenuClick As New BaseContextMenuClass.dClick(AddressOf ContextMenu_Click)
        If mContextMenu IsNot Nothing Then mContextMenu.AllClear()
        mContextMenu = New BelvoRo.VB.AppSettingMenuClass(Me, vTreeNode, Me.mSetting)
        mContextMenu.AddSettingTypeListNode(mContextMenuClick)
    End Sub

    ''' <summary>
    ''' Same steps, adding the items for a single setting type node, markup or CSS.
    ''' </summary>
    Private Sub CreateContextMenuSettingType(vTreeNode As TreeNode)
        Dim mContextMenuClick As New BaseContextMenuClass.dClick(AddressOf ContextMenu_Click)
        If mContextMenu IsNot Nothing Then mContextMenu.AllClear()
        mContextMenu = New BelvoRo.VB.AppSettingMenuClass(Me, vTreeNode, Me.mSetting)
        mContextMenu.AddSettingTypeNode(mContextMenuClick)
    End Sub

    ''' <summary>
    ''' Same steps, adding the items for tree, word and write setting nodes of either kind.
    ''' </summary>
    Private Sub CreateContextMenuSetting(vTreeNode As TreeNode)
        Dim mContextMenuClick As New BaseContextMenuClass.dClick(AddressOf ContextMenu_Click)
        If mContextMenu IsNot Nothing Then mContextMenu.AllClear()
        mContextMenu = New BelvoRo.VB.AppSettingMenuClass(Me, vTreeNode, Me.mSetting)
        mContextMenu.SettingNodeMenu(mContextMenuClick)
    End Sub
#End Region
End Class
