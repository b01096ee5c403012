' Event handlers and helpers for the settings form. They check the editor fields, then add,
' overwrite, reorder or delete rows in several ListViews: tags that must not break, string
' replacement on read and on write, and the markup and CSS colour lists. When a row is selected,
' its values are copied back into the editor controls. Rows are looked up by their Name key, and
' each sub-item gets a fixed Name that the selection handlers read back, so the add and select
' handlers must agree on those names. CheckUseSettingType reads the saved settings tree under
' mSetting to report where a type setting is still referenced.
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

Imports MarkupTreeLib.BelvoRo.VB

Partial Public Class FormSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 　タイプ別設定が他の設定で使用されているか確認する。
    ''' </summary>
    ''' <param name="vNode"></param>
    ''' <param name="vName"></param>
    ''' <param name="vAction"></param>
    ''' <returns></returns>
    Private Function CheckUseSettingType(ByVal vNode As TreeNode, ByVal vName As String, ByVal vAction As String) As String
        ' Holds one entry for each place where vName is in use, and its Count decides whether a
        ' message is built at all.
        Dim mDataClass As New DataClass
        Dim vBasePath As String

        ' An empty result means the setting is free to change. The same empty result comes back
        ' when the base path does not exist, so callers cannot tell these two cases apart.
        CheckUseSettingType = ""
        ' The markup or CSS branch is chosen from the text of vNode's grandparent. vNode must
        ' therefore have a parent and a grandparent, and there is no Try here, so any exception
        ' from this lookup reaches the caller.
        If vNode.Parent.Parent.Text = "マークアップ設定" Then
            vBasePath = "\Home\Markup\SettingTypeList\SettingTypeListType\"
        Else
            vBasePath = "\Home\Css\SettingTypeList\SettingTypeListType\"
        End If
        ' If no type-setting list has been saved under this branch yet, nothing can refer to
        ' vName.
        If mSetting.ExistsOfPath(vBasePath) = False Then
            Return ""
        End If

        With mSetting.ThreadOfPath(vBasePath)
            '　起動時設定ファイル指定
            If .Thread("cboSettingTypeStartup").DataValue("SelectedValue") = vName Then
                ' Reached only when the saved SelectedValue of the startup combo equals vName
                ' exactly.
                mDataClass.AddData("起動時に選択する設定", "")
            End If

            '　自動タイプ別設定選択
            '　自動タイプ別設定選択リスト
            With .Thread("livSettingTypeAutoSelectList").Thread("ListViewItem")
                ' Scans every saved auto-select row. Exit For stops at the first match, so this
                ' use is recorded at most once even when several rows name vName.
                For Each vKey As String In .Key
                    If .Thread(vKey).Thread("SubItem").DataValue("SearchSettingType") = vName Then
                        mDataClass.AddData("自動タイプ別設定選択", "")
                        Exit For
                    End If
                Next
            End With
            ' For example, with vAction "削除" the message ends with "削除してからタイプ別設定を削除してください。", after
            ' the use labels that GetAllDataValue returns with "と" as its argument.
            If mDataClass.Count > 0 Then
                CheckUseSettingType = mDataClass.GetAllDataValue("と") _
                                           & "に使用されています。" & Environment.NewLine _
                                           & vAction & "してからタイプ別設定を" & vAction & "してください。"
            End If
        End With
    End Function

    ''' <summary>
    ''' Removes every selected row from the non-breaking tag list. Any exception is reported through
    ''' ErrorMessage.
    ''' </summary>
    Private Sub btnDelNotBreak_Click(sender As System.Object, e As System.EventArgs) Handles btnDelNotBreak.Click
        Try

            With livNotBreakList
                ' Each selected row is removed by reference, so rows are matched as objects and
                ' not by their text.
                For Each vItem As ListViewItem In .SelectedItems
                    .Items.Remove(vItem)
                Next vItem
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a non-breaking tag rule, or overwrites the rule that has the same tag text after the
    ''' user confirms.
    ''' </summary>
    Private Sub btnAddNotBreak_Click(sender As System.Object, e As System.EventArgs) Handles btnAddNotBreak.Click
        Try
            With txtNotBreakTag
                ' An empty tag is rejected before anything else is checked, and the focus and
                ' selection go back to the field so it can be retyped.
                If .Text = "" Then
                    mMsg.MessageOut("要素が入力されていません。", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
            End With
            With txtNotBreakTagLimit
                ' IsNumeric lets through forms such as "1.5" or "1e10". CInt then rounds the
                ' first, and the second overflows Integer and ends in the Catch below.
                If IsNumeric(.Text) = False Then
                    mMsg.MessageOut("文字数条件には数字を入力してください。", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
                ' Negative limits are refused. Zero and any larger integer are accepted, because
                ' there is no upper bound here.
                If CInt(.Text) < 0 Then
                    mMsg.MessageOut("文字数条件には0以上の数字を入力してください。", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
            End With

            With livNotBreakList
                ' The row key is the tag text exactly as typed, so the same text overwrites the
                ' existing row in place and keeps its position in the list.
                If .Items.ContainsKey(txtNotBreakTag.Text) Then
                    If CommonLibClass.QuestionBox("同一の条件が存在します。上書きしますか？", "") = False Then Exit Sub
                    With .Items(txtNotBreakTag.Text)
                        If chkNotBreakTagRegexp.Checked Then
                            ' The regexp flag is stored as the text "有効" or "無効" and not as a
                            ' Boolean. The selection handler compares against "無効" to restore the
                            ' checkbox.
                            .SubItems("TagRegexp").Text = "有効"
                        Else
                            .SubItems("TagRegexp").Text = "無効"
                        End If
                        .SubItems("TagLimit").Text = txtNotBreakTagLimit.Text
                    End With
                Else
                    ' A new row gets its Name set to the tag text so that ContainsKey finds it on
                    ' the next add. Its sub-items are named TagRegexp and TagLimit, which are the
                    ' names the selection handler reads.
                    With .Items.Add(txtNotBreakTag.Text)
                        .Name = txtNotBreakTag.Text
                        If chkNotBreakTagRegexp.Checked Then
                            .SubItems.Add("有効").Name = "TagRegexp"
                        Else
                            .SubItems.Add("無効").Name = "TagRegexp"
                        End If
                        .SubItems.Add(txtNotBreakTagLimit.Text).Name = "TagLimit"
                    End With
                End If
            End With
            ' Only the tag field is cleared, so the regexp flag and the limit stay filled in for
            ' the next entry.
            txtNotBreakTag.Text = ""
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    '　改行しないタグ一覧
    Private Sub livNotBreakList_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles livNotBreakList.SelectedIndexChanged
        Try
            With livNotBreakList
                ' Copies the selected row into the editor. With several rows selected, the loop
                ' leaves the values of the last one in the fields.
                For Each vItem As ListViewItem In .SelectedItems
                    txtNotBreakTag.Text = vItem.Text
                    ' Any text other than "無効", including an empty sub-item, leaves the checkbox
                    ' checked.
                    If vItem.SubItems("TagRegexp").Text = "無効" Then
                        chkNotBreakTagRegexp.Checked = False
                    Else
                        chkNotBreakTagRegexp.Checked = True
                    End If
                    txtNotBreakTagLimit.Text = vItem.SubItems("TagLimit").Text
                Next vItem
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 　ファイルの内容をリストに反映させる。
    ''' </summary>
    ''' <param name="vListView"></param>
    ''' <param name="vFileName"></param>
    ''' <param name="vSubItemName"></param>
    ''' <remarks></remarks>
    Private Sub LoadListViewItemsFromFile(ByVal vListView As ListView, ByVal vFileName As String, ByVal vSubItemName As String)
        ' Reads the lines of vFileName through FileStreamClass, then adds one row per line to
        ' vListView.
        Dim vFileStream As New FileStreamClass
        vFileStream.Read(vFileName)
        With vFileStream
            For Each vLine As String In .Data
                With vListView
                    ' Each line is lowercased and used as both key and text. A file with "BR" and
                    ' "br" therefore yields a single row "br", and a line already in the list only
                    ' has its text rewritten.
                    If .Items.ContainsKey(vLine.ToLower) Then
                        .Items(vLine.ToLower).Text = vLine.ToLower
                    Else
                        With .Items.Add(vLine.ToLower)
                            .Name = vLine.ToLower
                            .Text = vLine.ToLower
                        End With
                    End If
                End With
            Next
        End With
    End Sub

    ''' <summary>
    ''' Turns the empty-element list editor on when list mode is chosen and off when slash mode is
    ''' chosen. When neither radio button is checked, nothing changes.
    ''' </summary>
    Private Sub rdoEmptyElementList_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoEmptyElementList.CheckedChanged
        Try
            If rdoEmptyElementList.Checked Then
                livEmptyElementList.Enabled = True
                btnDelEmptyElement.Enabled = True
                txtEmptyElementTag.Enabled = True
                chkEmptyElementClose.Enabled = True
                btnAddEmptyElement.Enabled = True
            ElseIf rdoEmptyElementSlash.Checked Then
                livEmptyElementList.Enabled = False
                btnDelEmptyElement.Enabled = False
                txtEmptyElementTag.Enabled = False
                chkEmptyElementClose.Enabled = False
                btnAddEmptyElement.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The virtual tag text box can be edited only while its checkbox is checked.
    ''' </summary>
    Private Sub chkVirtualTag_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkVirtualTag.CheckedChanged
        If chkVirtualTag.Checked Then
            txtVirtualTag.Enabled = True
        Else
            txtVirtualTag.Enabled = False
        End If
    End Sub
    '　読込時文字列置換
    '　読込時文字列置換リスト
    Private Sub livReadReplace_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles livReadReplace.SelectedIndexChanged
        Try
            With livReadReplace
                ' Copies the selected read-replace row into the editor. The radio buttons are set
                ' from the stored label texts, which in turn switch the condition group on or off
                ' through their CheckedChanged handlers.
                For Each vItem As ListViewItem In .SelectedItems
                    txtReadReplaceTarget.Text = vItem.Text
                    txtReadReplaceString.Text = vItem.SubItems("ReadReplaceString").Text
                    ' Any type text other than "テキスト" is treated as an attribute target.
                    If vItem.SubItems("ReadReplaceTargetType").Text = "テキスト" Then
                        rdoReadReplaceTargetText.Checked = True
                    Else
                        rdoReadReplaceTargetAttribute.Checked = True
                    End If
                    txtReadReplaceCondition.Text = vItem.SubItems("ReadReplaceCondition").Text
                    txtReadReplaceLevel.Text = vItem.SubItems("ReadReplaceLevel").Text
                    ' Attribute rows store an empty match text, so they always select the "not
                    ' matching" radio button.
                    If vItem.SubItems("ReadReplaceMatch").Text = "ある場合" Then
                        rdoReadReplaceMatch.Checked = True
                    Else
                        rdoReadReplaceNotMatch.Checked = True
                    End If
                Next vItem
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    '　読込時文字列置換削除
    Private Sub btnReadReplaceDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnReadReplaceDelete.Click
        Try
            With livReadReplace
                ' Removes every selected read-replace row. The row order that remains is not
                ' changed otherwise.
                For Each vItem As ListViewItem In .SelectedItems
                    .Items.Remove(vItem)
                Next vItem
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    '　読込時文字列置換追加
    Private Sub btnReadReplaceAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnReadReplaceAdd.Click
        ' Adds a read-replace rule, or overwrites the rule that has the same target and target
        ' type after the user confirms.
        Try
            With txtReadReplaceTarget
                If .Text = "" Then
                    mMsg.MessageOut("対象文字列が入力されていません。", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
            End With
            ' The level is validated only for text targets, because attribute rows store no level.
            If rdoReadReplaceTargetText.Checked Then
                With txtReadReplaceLevel
                    If IsNumeric(.Text) = False Then
                        mMsg.MessageOut("対象レベルは数字で入力してください。。", "Err", "")
                        .Focus()
                        .SelectAll()
                        Exit Sub
                    End If
                    ' The level must lie between 0 and 999 inclusive. For example, "999" passes,
                    ' while "1000" or "-1" are refused and the focus goes back to the field.
                    If CInt(.Text) < 0 OrElse CInt(.Text) > 999 Then
                        mMsg.MessageOut("対象レベルは0～999の範囲で入力してください。。", "Err", "")
                        .Focus()
                        .SelectAll()
                        Exit Sub
                    End If
                End With
            End If
            With livReadReplace
                ' The key is the target text followed by "True" or "False" from the text radio
                ' button. "abc" as text becomes "abcTrue" and as an attribute becomes "abcFalse",
                ' so both can exist side by side.
                If .Items.ContainsKey(txtReadReplaceTarget.Text & rdoReadReplaceTargetText.Checked.ToString) Then
                    If CommonLibClass.QuestionBox("同一の対象文字列が存在します。上書きしますか？", "") = False Then Exit Sub
                    ' An overwrite updates the sub-items in place, so the rule keeps its position
                    ' in the ordered list.
                    With .Items(txtReadReplaceTarget.Text & rdoReadReplaceTargetText.Checked.ToString)
                        .SubItems("ReadReplaceString").Text = txtReadReplaceString.Text
                        If rdoReadReplaceTargetText.Checked Then
                            .SubItems("ReadReplaceTargetType").Text = "テキスト"
                            .SubItems("ReadReplaceCondition").Text = txtReadReplaceCondition.Text
                            .SubItems("ReadReplaceLevel").Text = txtReadReplaceLevel.Text
                            If rdoReadReplaceMatch.Checked Then
                                .SubItems("ReadReplaceMatch").Text = "ある場合"
                            Else
                                .SubItems("ReadReplaceMatch").Text = "ない場合"
                            End If
                        Else
                            ' For attribute targets the condition, level and match are blanked,
                            ' which matches what a new attribute row stores.
                            .SubItems("ReadReplaceTargetType").Text = "属性値"
                            .SubItems("ReadReplaceCondition").Text = ""
                            .SubItems("ReadReplaceLevel").Text = ""
                            .SubItems("ReadReplaceMatch").Text = ""
                        End If
                        ' Selecting the row makes it visible as the current one in the list.
                        .Selected = True
                    End With
                Else
                    ' The row shows only the target text, while its Name also carries the type
                    ' flag. The displayed text can therefore repeat while the keys differ.
                    With .Items.Add(txtReadReplaceTarget.Text)
                        .Name = txtReadReplaceTarget.Text & rdoReadReplaceTargetText.Checked.ToString
                        .SubItems.Add(txtReadReplaceString.Text).Name = "ReadReplaceString"
                        If rdoReadReplaceTargetText.Checked Then
                            .SubItems.Add("テキスト").Name = "ReadReplaceTargetType"
                            .SubItems.Add(txtReadReplaceCondition.Text).Name = "ReadReplaceCondition"
                            .SubItems.Add(txtReadReplaceLevel.Text).Name = "ReadReplaceLevel"
                            If rdoReadReplaceMatch.Checked Then
                                .SubItems.Add("ある場合").Name = "ReadReplaceMatch"
                            Else
                                .SubItems.Add("ない場合").Name = "ReadReplaceMatch"
                            End If
                        Else
                            .SubItems.Add("属性値").Name = "ReadReplaceTargetType"
                            .SubItems.Add("").Name = "ReadReplaceCondition"
                            .SubItems.Add("").Name = "ReadReplaceLevel"
                            .SubItems.Add("").Name = "ReadReplaceMatch"
                        End If
                        .Selected = True
                    End With
                End If
            End With
            ' The reset runs after the row is selected. Selecting the row can refill the editor
            ' through the selection handler, so clearing the fields first would not leave them
            ' blank.
            txtReadReplaceTarget.Text = ""
            txtReadReplaceString.Text = ""
            txtReadReplaceCondition.Text = ""
            ' The level field falls back to "999", the top of the allowed range, and the match
            ' choice falls back to "not matching".
            txtReadReplaceLevel.Text = "999"
            rdoReadReplaceMatch.Checked = False
            rdoReadReplaceNotMatch.Checked = True
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    '　書込時文字列置換
    '　書込時文字列置換リスト
    Private Sub livWriteReplace_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles livWriteReplace.SelectedIndexChanged
        Try
            ' Works the same way as the read-replace selection handler, using the Write-named
            ' sub-items.
            With livWriteReplace
                For Each vItem As ListViewItem In .SelectedItems
                    txtWriteReplaceTarget.Text = vItem.Text
                    txtWriteReplaceString.Text = vItem.SubItems("WriteReplaceString").Text
                    If vItem.SubItems("WriteReplaceTargetType").Text = "テキスト" Then
                        rdoWriteReplaceTargetText.Checked = True
                    Else
                        rdoWriteReplaceTargetAttribute.Checked = True
                    End If
                    txtWriteReplaceCondition.Text = vItem.SubItems("WriteReplaceCondition").Text
                    txtWriteReplaceLevel.Text = vItem.SubItems("WriteReplaceLevel").Text
                    If vItem.SubItems("WriteReplaceMatch").Text = "ある場合" Then
                        rdoWriteReplaceMatch.Checked = True
                    Else
                        rdoWriteReplaceNotMatch.Checked = True
                    End If
                Next vItem
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    '　書込時文字列置換削除
    Private Sub btnWriteReplaceDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnWriteReplaceDelete.Click
        ' Removes every selected write-replace row.
        Try
            With livWriteReplace
                For Each vItem As ListViewItem In .SelectedItems
                    .Items.Remove(vItem)
                Next vItem
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    '　書込時文字列置換追加
    Private Sub btnWriteReplaceAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnWriteReplaceAdd.Click
        ' Works the same way as the read-replace add handler, for the write-time list.
        Try
            With txtWriteReplaceTarget
                If .Text = "" Then
                    mMsg.MessageOut("対象文字列が入力されていません。", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
            End With
            If rdoWriteReplaceTargetText.Checked Then
                With txtWriteReplaceLevel
                    If IsNumeric(.Text) = False Then
                        mMsg.MessageOut("対象レベルは数字で入力してください。。", "Err", "")
                        .Focus()
                        .SelectAll()
                        Exit Sub
                    End If
                    If CInt(.Text) < 0 OrElse CInt(.Text) > 999 Then
                        mMsg.MessageOut("対象レベルは0～999の範囲で入力してください。。", "Err", "")
                        .Focus()
                        .SelectAll()
                        Exit Sub
                    End If
                End With
            End If
            With livWriteReplace
                ' Joining the Boolean with & converts it to "True" or "False". The keys therefore
                ' take the same form as those in the read-replace list.
                If .Items.ContainsKey(txtWriteReplaceTarget.Text & rdoWriteReplaceTargetText.Checked) Then
                    If CommonLibClass.QuestionBox("同一の対象文字列が存在します。上書きしますか？", "") = False Then Exit Sub
                    With .Items(txtWriteReplaceTarget.Text & rdoWriteReplaceTargetText.Checked)
                        .SubItems("WriteReplaceString").Text = txtWriteReplaceString.Text
                        If rdoWriteReplaceTargetText.Checked Then
                            .SubItems("WriteReplaceTargetType").Text = "テキスト"
                            .SubItems("WriteReplaceCondition").Text = txtWriteReplaceCondition.Text
                            .SubItems("WriteReplaceLevel").Text = txtWriteReplaceLevel.Text
                            If rdoWriteReplaceMatch.Checked Then
                                .SubItems("WriteReplaceMatch").Text = "ある場合"
                            Else
                                .SubItems("WriteReplaceMatch").Text = "ない場合"
                            End If
                        Else
                            .SubItems("WriteReplaceTargetType").Text = "属性値"
                            .SubItems("WriteReplaceCondition").Text = ""
                            .SubItems("WriteReplaceLevel").Text = ""
                            .SubItems("WriteReplaceMatch").Text = ""
                        End If
                        .Selected = True
                    End With
                Else
                    With .Items.Add(txtWriteReplaceTarget.Text)
                        .Name = txtWriteReplaceTarget.Text & rdoWriteReplaceTargetText.Checked
                        .SubItems.Add(txtWriteReplaceString.Text).Name = "WriteReplaceString"
                        If rdoWriteReplaceTargetText.Checked Then
                            .SubItems.Add("テキスト").Name = "WriteReplaceTargetType"
                            .SubItems.Add(txtWriteReplaceCondition.Text).Name = "WriteReplaceCondition"
                            .SubItems.Add(txtWriteReplaceLevel.Text).Name = "WriteReplaceLevel"
                            If rdoWriteReplaceMatch.Checked Then
                                .SubItems.Add("ある場合").Name = "WriteReplaceMatch"
                            Else
                                .SubItems.Add("ない場合").Name = "WriteReplaceMatch"
                            End If
                        Else
                            .SubItems.Add("属性値").Name = "WriteReplaceTargetType"
                            .SubItems.Add("").Name = "WriteReplaceCondition"
                            .SubItems.Add("").Name = "WriteReplaceLevel"
                            .SubItems.Add("").Name = "WriteReplaceMatch"
                        End If
                        .Selected = True
                    End With
                End If
            End With
            ' Resets the editor after the selection, for the same reason as in the read-replace
            ' handler, with the level set back to "999".
            txtWriteReplaceTarget.Text = ""
            txtWriteReplaceString.Text = ""
            txtWriteReplaceCondition.Text = ""
            txtWriteReplaceLevel.Text = "999"
            rdoWriteReplaceMatch.Checked = False
            rdoWriteReplaceNotMatch.Checked = True
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    '　読込時文字列置換上へ
    Private Sub btnReadReplaceUp_Click(sender As System.Object, e As System.EventArgs) Handles btnReadReplaceUp.Click
        Try
            ' Passes the read-replace list to mTreeCtrl.ListViewItemUp. Any exception is reported
            ' through ErrorMessage.
            mTreeCtrl.ListViewItemUp(livReadReplace)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    '　読込時文字列置換下へ
    Private Sub btnReadReplaceDown_Click(sender As System.Object, e As System.EventArgs) Handles btnReadReplaceDown.Click
        Try
            ' Passes the read-replace list to mTreeCtrl.ListViewItemDown.
            mTreeCtrl.ListViewItemDown(livReadReplace)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    '　書込時文字列置換上へ
    Private Sub btnWriteReplaceUp_Click(sender As System.Object, e As System.EventArgs) Handles btnWriteReplaceUp.Click
        Try
            ' Passes the write-replace list to mTreeCtrl.ListViewItemUp.
            mTreeCtrl.ListViewItemUp(livWriteReplace)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    '　書込時文字列置換下へ
    Private Sub btnWriteReplaceDown_Click(sender As System.Object, e As System.EventArgs) Handles btnWriteReplaceDown.Click
        Try
            ' Passes the write-replace list to mTreeCtrl.ListViewItemDown.
            mTreeCtrl.ListViewItemDown(livWriteReplace)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    '　「カラー別設定」
    '　カラーリスト
    Private Sub livColor_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles livColorList.SelectedIndexChanged
        ' Shows the selected colour row in the two labels. lblColorTarget keeps the row text,
        ' which ColorSelect later uses as the lookup key.
        Try
            With livColorList
                For Each vItem As ListViewItem In .SelectedItems
                    lblColorTarget.Text = vItem.Text
                    lblTargetColor.Text = vItem.SubItems("TargetColor").Text
                    ' Six stored hex digits get the prefix "FF" to make an opaque ARGB value. For
                    ' example, "FF0000" becomes "FFFF0000", which parses to an Int32 that gives
                    ' opaque red. A value that is not hex throws and goes to the Catch.
                    lblTargetColor.BackColor = Color.FromArgb(Convert.ToInt32("FF" & vItem.SubItems("TargetColor").Text, 16))
                    ' Setting the text colour equal to the background hides the hex text, so the
                    ' label shows as a plain colour swatch.
                    lblTargetColor.ForeColor = lblTargetColor.BackColor
                Next vItem
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    '　色の選択ボタンを押した場合
    Private Sub btnColorSelect_Click(sender As System.Object, e As System.EventArgs) Handles btnColorSelect.Click
        ' Opens the colour picker for the row named in lblColorTarget.
        ColorSelect(livColorList, lblTargetColor, lblColorTarget.Text)
    End Sub
    '　色の選択
    Private Sub lblTargetColor_Click(sender As System.Object, e As System.EventArgs) Handles lblTargetColor.Click
        ' Clicking the swatch label does the same as the select button.
        ColorSelect(livColorList, lblTargetColor, lblColorTarget.Text)
    End Sub
    ''' <summary>
    '''  色を選択し、リストに反映する。
    ''' </summary>
    ''' <param name="vListView"></param>
    ''' <param name="vColorLabel"></param>
    ''' <param name="vTargetString"></param>
    ''' <remarks></remarks>
    Private Sub ColorSelect(vListView As ListView, vColorLabel As Label, vTargetString As String)
        ' Requires a row whose key equals vTargetString. That string is the Text of the selected
        ' row, so each colour row's Name must match its Text for this lookup to work, and nothing
        ' is selected until a row is clicked.
        If vListView.Items.ContainsKey(vTargetString) = False Then
            mMsg.MessageOut("リストの行を選択してください。", "Err", "")
            Exit Sub
        End If
        ' Keeps the last six characters of the dialog result. An empty result means no colour was
        ' chosen, and the label and row are left unchanged.
        Dim vTargetColor As String = Strings.Right(mApp.ShowColorDialog(vColorLabel.Text, gConfig, Me), 6)
        If vTargetColor = "" Then Exit Sub
        With vColorLabel
            .Text = vTargetColor
            ' The label is updated first, so the row below reads its new hex text from the label
            ' and both always show the same value.
            .BackColor = Color.FromArgb(Convert.ToInt32("FF" & .Text, 16))
            .ForeColor = .BackColor
        End With
        With vListView.Items(vTargetString)
            ' Builds the same opaque colour from the label text and applies it to the TargetColor
            ' sub-item as both its text colour and its background colour.
            Dim vColor As Color = Color.FromArgb(Convert.ToInt32("FF" & vColorLabel.Text, 16))
            .SubItems("TargetColor").Text = vColorLabel.Text
            .SubItems("TargetColor").ForeColor = vColor
            .SubItems("TargetColor").BackColor = vColor
        End With
    End Sub
    '　「CSSスタイル別設定」
    '　CSSカラーリスト
    '　色の選択ボタンを押した場合
    Private Sub btnCssColorSelect_Click(sender As System.Object, e As System.EventArgs) Handles btnCssColorSelect.Click
        ' Same as the markup colour button, but on the CSS colour list and its labels.
        ColorSelect(livCssColorList, lblCssTargetColor, lblCssColorTarget.Text)
    End Sub
    '　色の選択
    Private Sub lblCssTargetColor_Click(sender As System.Object, e As System.EventArgs) Handles lblCssTargetColor.Click
        ' Same as the markup swatch click, for the CSS colour list.
        ColorSelect(livCssColorList, lblCssTargetColor, lblCssColorTarget.Text)
    End Sub
    Private Sub livCssColorList_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles livCssColorList.SelectedIndexChanged
        ' Shows the selected CSS colour row using the same hex-to-opaque conversion as the markup
        ' colour list.
        Try
            With livCssColorList
                For Each vItem As ListViewItem In .SelectedItems
                    lblCssColorTarget.Text = vItem.Text
                    lblCssTargetColor.Text = vItem.SubItems("TargetColor").Text
                    lblCssTargetColor.BackColor = Color.FromArgb(Convert.ToInt32("FF" & vItem.SubItems("TargetColor").Text, 16))
                    lblCssTargetColor.ForeColor = lblCssTargetColor.BackColor
                Next vItem
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Enables the read-replace condition group only when the target is text. The paired attribute
    ''' handler disables it again.
    ''' </summary>
    Private Sub rdoReadReplaceTargetText_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoReadReplaceTargetText.CheckedChanged
        If rdoReadReplaceTargetText.Checked Then
            grpReadRepCondition.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Attribute targets take no condition, level or match, so the group is disabled.
    ''' </summary>
    Private Sub rdoReadReplaceTargetAttribute_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoReadReplaceTargetAttribute.CheckedChanged
        If rdoReadReplaceTargetAttribute.Checked Then
            grpReadRepCondition.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Same as the read-side handler, for the write-replace condition group.
    ''' </summary>
    Private Sub rdoWriteReplaceTargetText_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoWriteReplaceTargetText.CheckedChanged
        If rdoWriteReplaceTargetText.Checked Then
            grpWriteRepCondition.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Disables the write-replace condition group for attribute targets.
    ''' </summary>
    Private Sub rdoWriteReplaceTargetAttribute_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoWriteReplaceTargetAttribute.CheckedChanged
        If rdoWriteReplaceTargetAttribute.Checked Then
            grpWriteRepCondition.Enabled = False
        End If
    End Sub
    Private Sub chkTagOfWord_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkTagOfWord.CheckedChanged
        ' The logic is inverted compared with the virtual-tag checkbox: the text box can be edited
        ' only while chkTagOfWord is unchecked.
        txtTagOfWord.Enabled = Not chkTagOfWord.Checked
    End Sub
End Class
