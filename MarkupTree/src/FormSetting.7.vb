' Keeps the settings form's controls consistent with each other: some checkboxes switch their
' related inputs on or off, and the font page links the target list to the font name and size
' controls. Selecting a row in livFont loads that row's stored font into lstFontName and
' cboFontSize while mFontInitialProc is set, so those controls' change handlers skip writing back.
' Once the flag is cleared, the user's edits go through FontSelect into the selected row's
' TargetFontName and TargetFontSize subitems.
Partial Public Class FormSetting
    Inherits System.Windows.Forms.Form

    Private Sub chkPropertyOfWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkPropertyOfWord.CheckedChanged
        ' The relation is inverted: ticking the box disables the text box, so its value can only
        ' be edited while the box is clear.
        txtPropertyOfWord.Enabled = Not chkPropertyOfWord.Checked
    End Sub
    Private Sub chkCssPropertyOfWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkCssPropertyOfWord.CheckedChanged
        txtCssPropertyOfWord.Enabled = Not chkCssPropertyOfWord.Checked
    End Sub

    Private Sub chkBackup_CheckedChanged(sender As Object, e As EventArgs) Handles chkBackup.CheckedChanged
        If chkBackup.Checked Then
            txtBackupFolder.Enabled = True
            chkBackupHistory.Enabled = True
        Else
            txtBackupFolder.Enabled = False
            chkBackupHistory.Enabled = False
        End If
    End Sub

    Private Sub livFont_SelectedIndexChanged(sender As Object, e As EventArgs) Handles livFont.SelectedIndexChanged
        Try
            ' The flag guards against re-entry: setting lstFontName.SelectedIndex and
            ' cboFontSize.Text below would otherwise fire their handlers and write the values
            ' straight back into the row being loaded.
            If mFontInitialProc Then Exit Sub
            mFontInitialProc = True

            With livFont
                For Each item As ListViewItem In .SelectedItems
                    lblFontTarget.Text = item.Text
                    Dim listIndex As Integer = lstFontName.FindStringExact(item.SubItems.Item("TargetFontName").Text)
                    If listIndex = -1 Then
                        'フォント設定が有効でない場合
                        listIndex = lstFontName.FindStringExact(gFontClass.GetRecommendFontName)
                    End If
                    lstFontName.SelectedIndex = listIndex
                    '「基本」を使った場合は、設定を統一するため、表示のフォントを変えていますが、
                    '実際はフォントが変更できないため、9にしています。表示には影響していません。
                    If item.Text = "基本" OrElse item.Text = "メイン画面の基本" Then
                        With cboFontSize
                            .Text = "9"
                            .Enabled = False
                        End With
                    Else
                        cboFontSize.Enabled = True
                        cboFontSize.Text = item.SubItems.Item("TargetFontSize").Text
                    End If
                Next item
            End With

            mFontInitialProc = False
        Catch ex As Exception
            ' The flag is cleared here too, so that one failure does not leave both font change
            ' handlers ignoring every later edit.
            mFontInitialProc = False
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub lstFontName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstFontName.SelectedIndexChanged
        If mFontInitialProc Then Exit Sub
        FontSelect(livFont, lblFontTarget.Text, lstFontName, cboFontSize.Text)
    End Sub

    Private Sub cboFontSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFontSize.SelectedIndexChanged
        If mFontInitialProc Then Exit Sub
        FontSelect(livFont, lblFontTarget.Text, lstFontName, cboFontSize.Text)
    End Sub

    Private Sub FontSelect(ByVal vListView As ListView, ByVal vTargetString As String, ByVal vFontName As ListBox, ByVal vFontSize As String)
        ' With no row selected or no font chosen, nothing is written.
        If vListView.SelectedItems.Count = 0 Then Exit Sub
        If vFontName.SelectedItem Is Nothing Then Exit Sub
        ' The row is found by its key, using the label text copied from item.Text, so each row's
        ' key must equal its display text.
        With vListView.Items.Item(vTargetString)
            .SubItems.Item("TargetFontName").Text = vFontName.SelectedItem.ToString
            .SubItems.Item("TargetFontSize").Text = vFontSize
        End With
    End Sub

End Class
