' Handles reloading the open file, the virtual-tag batch replace dialog, and a few focus and mouse
' events on the main markup form. Reload reopens the current file from disk after removing it from
' gFileList. It is reached from the reload menu after a Yes/No prompt, or from menu items named
' Reload and Cancel, which also clear mUpdateFlag and return the status label and
' ToolStripSplitButton1 to their idle state. The batch replace dialog opens only after several
' checks pass, and gDaialogFlag stays set for the whole attempt.
Option Explicit On
Option Strict On

Imports MarkupTreeLib.MarkupTree.VB
Imports MarkupTreeLib.Common.VB
Imports MarkupTreeLib.BelvoRo.VB

Partial Public Class FormMarkupMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses the action by the Name of the clicked ToolStripMenuItem, and a sender of any other
    ''' type makes CType throw. Both known names clear mUpdateFlag and reset the status label and
    ''' split button, while any other name changes nothing.
    ''' </summary>
    Private Sub mCustom01_Click(sender As Object, e As EventArgs)
        Select Case CType(sender, ToolStripMenuItem).Name
            Case "Cancel"
                mUpdateFlag = False
                StatusLabel1.BackColor = SystemColors.Control
                StatusLabel1.Text = ""
                ToolStripSplitButton1.Visible = False
            Case "Reload"
                mUpdateFlag = False
                Call Reload()
                StatusLabel1.BackColor = SystemColors.Control
                StatusLabel1.Text = ""
                ToolStripSplitButton1.Visible = False
            Case Else
        End Select

    End Sub

    Private Sub ToolStripSplitButton1_ButtonClick(sender As Object, e As EventArgs) Handles ToolStripSplitButton1.ButtonClick
        ' Clicking the button face opens the same drop-down as the arrow does, so the split button
        ' acts as a plain drop-down.
        ToolStripSplitButton1.ShowDropDown()
    End Sub

    ''' <summary>
    ''' Does nothing when no path is recorded or the file is gone from disk. The path is copied to a
    ''' local before the list entry is removed and the source-type handler runs, and OpenFile
    ''' receives that copy.
    ''' </summary>
    Private Sub Reload()

        If mApp.OpenFilePath <> "" AndAlso
        System.IO.File.Exists(mApp.OpenFilePath) Then
            Dim mFilePath As String = mApp.OpenFilePath
            gFileList.RemoveFile(mApp.OpenFilePath)
            ' The handler is called directly with Nothing for both sender and event arguments, so
            ' any use it makes of them has to cope with Nothing.
            ToolStripSourceType_SelectedIndexChanged(Nothing, Nothing)
            ToolStripSourceType.Enabled = True

            Call OpenFile(mFilePath)
        End If

    End Sub

    ''' <summary>
    ''' Reloads only on Yes, and the prompt warns that edits in progress are discarded.
    ''' </summary>
    Private Sub mnuReload_Click(sender As Object, e As EventArgs) Handles mnuReload.Click
        If MsgBox("再読み込みしますか？" & Environment.NewLine &
                  "編集中の内容は破棄されます。", MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.Yes Then
            Call Reload()
        End If
    End Sub

    ''' <summary>
    ''' Bound to mnuVTagBatchReplace.Click. The selected node is saved first. The dialog then opens
    ''' only when this is the only file in gFileList, the file has a path, and Undo reports no
    ''' unsaved change; each failed check shows an error and returns.
    ''' </summary>
    Private Sub mnuVTagSync_Click(sender As Object, e As EventArgs) Handles mnuVTagBatchReplace.Click
        Try
            gDaialogFlag = True

            SaveAndShowNodeAndPanel(TreeView1.SelectedNode)
            If gFileList.FileList.Count > 1 Then
                mApp.Msg.MessageOut("仮想タグ同期処理を行うには、他のマークアップツリーをすべて終了させてください。", "Err", "")
                Exit Sub
            End If

            If mApp.OpenFilePath = "" Then
                mApp.Msg.MessageOut("ファイルが開かれていないか、保存されていません。" & Environment.NewLine &
                                    "同期元のファイルをオープンするか、現在編集中のファイルを保存してください。", "Err", "")
                Exit Sub
            End If

            If mApp.Undo.UpdateFlag = True Then
                mApp.Msg.MessageOut("現在編集中のファイルを保存してください。", "Err", "")
                Exit Sub
            End If

            ' One dialog instance is reused and handed the current mApp on every call. If DispTag
            ' reports a cancelled tag choice, the instance is dropped, so the next call builds a
            ' new one.
            If gFormVTagBatchReplace Is Nothing Then
                gFormVTagBatchReplace = New FormVTagBatchReplace()
            End If
            gFormVTagBatchReplace.App = mApp

            If gFormVTagBatchReplace.DispTag() = False Then
                'タグ指定がキャンセルされた場合
                gFormVTagBatchReplace = Nothing
                Exit Sub
            End If

            gFormVTagBatchReplace.ShowDialog()

        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            ' This Finally block also runs on the early Exit Sub returns, so the flag is always
            ' cleared and CheckOtherProgramEdit always runs.
            gDaialogFlag = False
            CheckOtherProgramEdit()
        End Try
    End Sub

    Private Sub TreeView1_Enter(sender As Object, e As EventArgs) Handles TreeView1.Enter

        Dim node As TreeNode = TreeView1.SelectedNode

        ' Entering the tree saves the selected node and its panel.
        SaveNodeAndPanel(TreeView1.SelectedNode)

    End Sub

    Private Sub FormMarkupMain_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown
        ' The guard covers clicks that arrive before mApp is set, and a click on the form hides a
        ' visible incremental search window.
        If mApp IsNot Nothing Then
            If mApp.FormIncrementalSearch.Visible Then
                mApp.FormIncrementalSearch.Visible = False
            End If
        End If
    End Sub

    Private Sub grdMarkupProperty_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdMarkupProperty.CellContentClick

    End Sub

    Private Sub grdMarkupProperty_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles grdMarkupProperty.PreviewKeyDown

    End Sub

    Private Sub grdMarkupProperty_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles grdMarkupProperty.RowsAdded

    End Sub

End Class
