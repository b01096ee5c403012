' Runs the user side of one editor window: tree drag and drop between windows, node selection with
' its property panel, and the File, Help, Tools and settings menus. A drag starts in ItemDrag,
' which builds a drag image, loads the node's panel and blocks in DoDragDrop while DragOver on
' each tree sets the allowed effect and scrolls. When the drop returns, ItemDrag removes a moved
' source node and applies the paste or insert to the window held in gDropForm. Selection changes
' are delayed through Timer1 before the panel is swapped. The save and dialog commands set
' gDaialogFlag for the time they run and clear it in Finally.
Imports System.Web
Imports System.IO
Imports System.Text
Imports MarkupTreeLib.BelvoRo.VB

Partial Public Class FormMarkupMain
    Inherits System.Windows.Forms.Form

#Region "ドラッグ"
    ''' <summary>
    ''' Records the dragged node in mDragNode so DragOver can refuse drops onto it or its children.
    ''' It then waits in DoDragDrop and afterwards acts on the drop-side state gDragAction,
    ''' gDropForm, gDragTarget and gDragSourceString, which it only reads and resets.
    ''' </summary>
    Private Sub TreeView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeView1.ItemDrag

        Try
            ' The pointer is read before any selection or focus change, so the hotspot below
            ' matches where the drag started.
            Dim vMouse As Point = Me.TreeView1.PointToClient(Control.MousePosition)

            Dim tree As System.Windows.Forms.TreeView = DirectCast(sender, System.Windows.Forms.TreeView)

            '選択する
            tree.SelectedNode = DirectCast(e.Item, TreeNode)

            mDragNode = DirectCast(e.Item, TreeNode)

            tree.Focus()

            '描画するイメージを作成
            '幅はラベルの幅 + インデント。ただし、256を超えない
            Dim imgWidth As Integer
            ' The image is capped at 256 pixels: a label 300 wide with Indent 19 gives 319, so 256
            ' is used, while a label 100 wide gives 119.
            If mDragNode.Bounds.Size.Width + TreeView1.Indent > 256 Then
                imgWidth = 256
            Else
                imgWidth = mDragNode.Bounds.Size.Width + TreeView1.Indent
            End If
            ImageListOfDrag.Images.Clear()
            ImageListOfDrag.ImageSize = New Size(imgWidth, mDragNode.Bounds.Height)
            Dim img As New Bitmap(imgWidth, mDragNode.Bounds.Height)
            Dim g As Graphics = Graphics.FromImage(img)
            ' The node's icon is drawn at the left edge and its text is drawn after it, starting
            ' at x = Indent, so both fit the width computed above.
            g.DrawImage(ImageList1.Images(mDragNode.ImageKey), 0, 0)
            '文字列を描く
            Using vBrush As New SolidBrush(TreeView1.ForeColor)
                g.DrawString(mDragNode.Text, TreeView1.Font, vBrush, TreeView1.Indent, 1)
            End Using
            g.Dispose()
            ImageListOfDrag.Images.Add(img)
            '現在のマウスポインタの位置にドラッグ時の画像を表示する
            Dim x As Integer = (vMouse.X + TreeView1.Indent) - mDragNode.Bounds.Left
            Dim y As Integer = (vMouse.Y) - mDragNode.Bounds.Top


            If ImageListClass.ImageList_BeginDrag(ImageListOfDrag.Handle, 0, x, y) = True Then
                ' The dragged node's panel is saved and shown before the blocking DoDragDrop call,
                ' so the tree holds any pending edits when CopySource serializes it.
                SaveAndShowNodeAndPanel(DirectCast(e.Item, TreeNode))

                'ドラッグする
                Dim result As DragDropEffects = tree.DoDragDrop(mApp.CopySource(DirectCast(e.Item, TreeNode), AppBaseApplicationClass.enumSaveFileCheckMode.None), DragDropEffects.All)

                'ESCキーが押されたか、ドロップ先がなかった時は
                If result = DragDropEffects.None Then
                    mDragNode = Nothing
                    ImageListClass.ImageList_EndDrag()
                Else
                    ' On a move the source is deleted before the target changes, with undo data
                    ' for the delete recorded first; the node named "Top" goes through
                    ' DeleteNodeWithOutTargetNode instead of DeleteNode.
                    If (result And DragDropEffects.Move) = DragDropEffects.Move Then
                        mApp.SetUndoDataOfDelete(AppUndoClass.eBehavior.Delete, DirectCast(e.Item, TreeNode), False)
                        If CType(e.Item, TreeNode).Name = "Top" Then
                            mApp.DeleteNodeWithOutTargetNode(DirectCast(e.Item, TreeNode))
                        Else
                            mApp.DeleteNode(DirectCast(e.Item, TreeNode))
                        End If
                    End If
                    ' With no pending paste or insert, the drag image is ended and nothing is
                    ' written to a target.
                    If gDragAction = enumDragAction.eNone Then
                        mDragNode = Nothing
                        ImageListClass.ImageList_EndDrag()
                        Exit Sub
                    End If
                    ' Undo data is stored in the target form's App before the paste or insert
                    ' changes its tree. Only a move chains it to the delete above, so one undo
                    ' takes back the move; a copy is undone alone.
                    gDropForm.App.SetUndoDataOfDelete(AppUndoClass.eBehavior.DeleteChecked, gDragTarget, (result And DragDropEffects.Move) = DragDropEffects.Move)
                    ' ePaste passes the target node to PasteSource, while eInsert places the text
                    ' at the target's index under the target's parent.
                    If gDragAction = enumDragAction.ePaste Then
                        gDropForm.App.PasteSource(gDragTarget, gDragSourceString)
                    ElseIf gDragAction = enumDragAction.eInsert Then
                        gDropForm.App.InsertSourcePaste(gDragTarget.Index, gDragTarget.Parent, gDragSourceString, "")

                    End If
                    ' The shared drag state is reset and the drag image is ended, so the next drag
                    ' starts clean.
                    gDragAction = enumDragAction.eNone
                    mDragNode = Nothing
                    ImageListClass.ImageList_EndDrag()
                    gDropForm.TreeView1.Refresh()
                End If

            End If
        Catch ex As Exception
            ' Clears the progress bar and status text left by the failed operation before showing
            ' the error.
            mApp.Msg.Clear("プログレスバー")
            mApp.Msg.MessageOut("", "SBar", "")
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Decides the effect for every pointer movement over this tree, including drags that come from
    ''' other windows; any exception is silently dropped so the drag continues.
    ''' </summary>
    Private Sub TreeView1_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles TreeView1.DragOver
        Try
            If e.Data.GetDataPresent(GetType(String)) Then  '文字列ならコピー可
                Me.PointToClient(Cursor.Position)
                'アイコンを動かす
                ImageListClass.ImageList_DragMove(Cursor.Position.X - Me.Left, Cursor.Position.Y - Me.Top)

                'Shiftキーが押されているか調べる
                ' Mono leaves e.KeyState at 0 while dragging, so Shift and Ctrl are also read from
                ' ModifierKeys.
                If e.KeyState = 5 Or e.KeyState = 13 Or (Control.ModifierKeys And Not Keys.Control) = Keys.Shift Then
                    mDragShiftKey = True

                Else
                    mDragShiftKey = False

                End If

                ' Copy needs Ctrl (bit 8 or ModifierKeys) and a source that allows Copy; otherwise
                ' Move is used if allowed, and None is used if neither is allowed.
                If ((e.KeyState And 8) = 8 Or (Control.ModifierKeys And Keys.Control) = Keys.Control) And (e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy Then
                    'Ctrlキーが押されていればDropEffect.Copy
                    'ただし、e.AllowedEffectにCopyが含まれていない場合は、'Ctrlキーが押されていない時の処理をする必要あり   
                    e.Effect = DragDropEffects.Copy
                ElseIf (e.AllowedEffect And DragDropEffects.Move) = DragDropEffects.Move Then
                    'Ctrlキーが押されていなければDropEffect.Move
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.None '禁止
                End If

                '※MultiSortTreeView
                '背景色そのままだとマーク(□)が残ってしまう。
                'その場合、下記を実行すれば透過なので問題解消

                ImageListClass.ImageList_DragShowNolock(False)

                'DragDropEffects.Noneの時はスルー
                If e.Effect <> DragDropEffects.None Then

                    'マウスのある場所のノードを調べる
                    Dim tree As TreeView = DirectCast(sender, TreeView)
                    ' e.X and e.Y are screen coordinates, so they are converted to this tree's
                    ' client area before the hit test.
                    Dim target As TreeNode = tree.GetNodeAt(tree.PointToClient(New Point(e.X, e.Y)))

                    'マウス下のノードが選択されていない時は選択する
                    'ただし、未選択状態でもドラッグ＆ドロップは可能
                    If target IsNot Nothing AndAlso Not target.IsSelected Then
                        ' Selecting the node under the pointer shows the user where the drop will
                        ' land.
                        tree.SelectedNode = target

                    End If
                    '自分の中にドラッグされていたら、ドロップ禁止;
                    If target IsNot Nothing Then
                        ' When mDragNode is Nothing the drag came from another window and any node
                        ' is a valid target; otherwise the dragged node itself and its descendants
                        ' are refused.
                        If (mDragNode Is Nothing) Or (mDragNode IsNot Nothing AndAlso Not target Is mDragNode AndAlso Not TreeAndPanelContorlClass.IsChildNode(mDragNode, target)) Then
                            ' With Shift held, a drop onto an empty element is refused, except on
                            ' the node named "Top".
                            If mDragShiftKey Then   '目的地が空の時ドロップ禁止
                                If target.Name <> "Top" Then
                                    If mApp.isEmptyElementByNode(target, mApp.EmptyElement) Then
                                        e.Effect = DragDropEffects.None
                                    End If
                                End If
                            End If
                        Else
                            e.Effect = DragDropEffects.None
                        End If
                    End If
                End If

                'ここまでドラッグしたとき、スクロールしない時がある。その時はスクロール処理を入れる
                'スクロール処理　開始

                DragScroll()
                'スクロール処理　終了

                ImageListClass.ImageList_DragShowNolock(True)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Scrolls one line when the pointer is within 20 pixels of the top or bottom edge: with a tree
    ''' 300 high, a pointer at Y 285 gives 305 &gt; 300 and scrolls down, and one at Y 10 scrolls
    ''' up.
    ''' </summary>
    Private Sub DragScroll()

        Dim p As Point
        p = Me.TreeView1.PointToClient(Cursor.Position)
        If p.Y + 20 > TreeView1.Height Then
            'WM_VSCROLL, SB_LINEDOWN
            SendMessage(TreeView1.Handle, &H115, 1, 1)

        ElseIf p.Y < 20 Then
            'WM_VSCROLL, SB_LINEUP
            SendMessage(TreeView1.Handle, &H115, 0, 1)

        End If
    End Sub

    Private Sub TreeView1_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DragLeave
        Try
            'この呼び出しを追加
            ImageListClass.ImageList_DragLeave(Me.Handle)
            ' When the drag leaves this tree, this form is recorded in the shared gDropForm.
            gDropForm = Me
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "ファイルメニュー関連"
    Private Sub MnuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Try

            Close()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    Private Sub mnuAllFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAllFileExit.Click
        Try
            ' Every window is asked first, as Application.Exit asks on Windows; キャンセル on any
            ' one leaves them all open.
            Dim xForms As New ArrayList(gForms.Values)
            ' The snapshot lets both loops see the same set of windows even if gForms changes
            ' while windows close.
            For Each frm As FormMarkupMain In xForms
                Dim xClosing As New FormClosingEventArgs(CloseReason.ApplicationExitCall, False)
                ' Calls the closing handler directly, with the reason it would get from an
                ' application exit, so each window can prompt for unsaved changes.
                frm.FormMarkupMain_FormClosing(frm, xClosing)
                If xClosing.Cancel Then Exit Sub
            Next
            ' Then each is closed as 終了 closes it, without its question again (Mono's
            ' Application.Exit raises no FormClosed, where the layout is saved).
            For Each frm As FormMarkupMain In xForms
                ' Detaching the handler before Close keeps a window that has already answered from
                ' prompting a second time.
                RemoveHandler frm.FormClosing, AddressOf frm.FormMarkupMain_FormClosing
                frm.Close()
            Next
            Application.Exit()

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
#End Region
#Region "TreeView関連"
    ''' <summary>
    ''' A right click selects the node under the pointer and builds and shows its context menu
    ''' there; over blank space the node passed is Nothing.
    ''' </summary>
    Private Sub TreeView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseClick
        Try

            If e.Button = MouseButtons.Right Then

                TreeView1.SelectedNode = TreeView1.GetNodeAt(e.X, e.Y)
                mApp.CreateContextMenu(TreeView1.GetNodeAt(e.X, e.Y))
                mApp.ContextMenu.ContextMenuStrip.Show(TreeView1, New Point(e.X, e.Y))
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Skipped while a source is loading. Otherwise the context menu is removed until the panel
    ''' catches up, and Timer1 is restarted, so quick moves through the tree only load the panel for
    ''' the last node.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim vNode As TreeNode = TreeView1.SelectedNode
        Try

            If mApp.LoadSourceNow = True Then Exit Sub
            'ノードが選択されたらコンテキストメニューをつける
            TreeView1.ContextMenuStrip = Nothing

            mAfterSelectNode = e.Node
            With Timer1
                ' Turning the timer off and on again restarts its interval, so each new selection
                ' pushes the panel load further back.
                .Enabled = False
                .Enabled = True
                .Start()
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try

            Timer1.Stop()


            SyncLock Me
                ' The delayed load is applied only if the node chosen in AfterSelect is still
                ' selected when the timer fires.
                If mAfterSelectNode Is TreeView1.SelectedNode Then
                    TreeView1.ContextMenuStrip = mApp.ContextMenu.ContextMenuStrip
                    SaveAndShowNodeAndPanel(mAfterSelectNode)
                End If
            End SyncLock
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Saves the node whose panel was shown last, found again by its path key, then switches the
    ''' panel to vNode. If the earlier node no longer exists or has no settings entry for its path,
    ''' nothing is saved. Does nothing for Nothing.
    ''' </summary>
    Public Sub SaveAndShowNodeAndPanel(ByVal vNode As TreeNode)

        If vNode Is Nothing Then
            Exit Sub
        End If
        With mApp.TreeCtrl
            mApp.DispTree.UpdateTreeNodeText(.PreviousPanelFullPathKey)
            If .GetNodeFromPath(.PreviousPanelFullPathKey) IsNot Nothing Then
                If mApp.Setting.ExistsOfPath(.PreviousPanelFullPathKey) Then
                    mApp.Tree.SaveNode(.GetNodeFromPath(.PreviousPanelFullPathKey), mApp.Setting.ThreadOfPath(.PreviousPanelFullPathKey), True)
                    .ComparePanel(mApp.Setting, .GetNodeFromPath(.PreviousPanelFullPathKey))
                End If

            End If
            ' mUpdateGrid is True while the panel is rebuilt and the grid resized, and is cleared
            ' before the path and context menu are updated.
            mUpdateGrid = True
            .ChangePanel(Me, vNode, mApp.Setting)
            With mApp.PropertyClass.GridProperty
                .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                .AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
            End With
            mUpdateGrid = False
            mApp.DisplayNodePath(vNode)
        End With
        mApp.CreateContextMenu(vNode)

        ' The status bar shows the full node count, including nested nodes.
        mApp.Msg.MessageOut(TreeView1.GetNodeCount(True) & "ノード", "NodeCount", "")

    End Sub
    ''' <summary>
    ''' Writes vNode's panel back into the tree and settings without changing the panel, and only
    ''' when settings hold vNode's path; the save commands call it before writing the file.
    ''' </summary>
    Public Sub SaveNodeAndPanel(ByVal vNode As TreeNode)

        If vNode Is Nothing Then
            Exit Sub
        End If
        With mApp.TreeCtrl
            mApp.DispTree.UpdateTreeNodeText(.GetFullPathOfKey(vNode))
            If mApp.Setting.ExistsOfPath(.GetFullPathOfKey(vNode)) Then
                mApp.Tree.SaveNode(vNode, mApp.Setting.ThreadOfPath(.GetFullPathOfKey(vNode)), True)
                .ComparePanel(mApp.Setting, vNode)
                .SavePanel(mApp.Setting.CreateThreadOfPath(.GetFullPathOfKey(vNode), DataClass.eKeyType.Name), .GetFullPathOfKey(vNode))

            End If
        End With
        mApp.CreateContextMenu(vNode)
    End Sub
    ''' <summary>
    ''' Shows vNode's panel without saving the one shown before; only the earlier node's tree text
    ''' is refreshed.
    ''' </summary>
    Public Sub ShowNodeAndPanel(ByVal vNode As TreeNode)

        If vNode Is Nothing Then
            Exit Sub
        End If
        With mApp.TreeCtrl

            mApp.DispTree.UpdateTreeNodeText(.PreviousPanelFullPathKey)
            mUpdateGrid = True
            .ShowPanel(Me, vNode, mApp.Setting)
            mUpdateGrid = False
            mApp.DisplayNodePath(vNode)
        End With
        mApp.CreateContextMenu(vNode)
        mApp.Msg.MessageOut(TreeView1.GetNodeCount(True) & "ノード", "NodeCount", "")
    End Sub
    ''' <summary>
    ''' Joins text with a single space unless a line break is involved: "a" and "b" give "a b",
    ''' while "a" + CrLf and "b" give "a", a line break, then "b". An empty source returns vAddStr
    ''' unchanged.
    ''' </summary>
    Private Function AddString(vSource As String, vAddStr As String) As String
        If vSource.Length = 0 Then
            Return vAddStr
        ElseIf Strings.Right(vSource, 2) = vbCrLf Or vAddStr = vbCrLf Then
            Return vSource & vAddStr
        Else
            Return vSource & " " & vAddStr
        End If
    End Function
#End Region
#Region "ファイル"
    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        Try
            ' The flag stays set only while the dialog is open, so a window that OpenFile
            ' creates loads as usual.
            gDaialogFlag = True
            Dim OpenFileDialog1 As New OpenFileDialog
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Filter = _
                "HTMLファイル(*.html;*.htm)|*.html;*.htm|" & _
                "CSSファイル(*.css)|*.css|" & _
                "すべてのファイル(*.*)|*.*"
            OpenFileDialog1.FilterIndex = 1
            OpenFileDialog1.Title = "開くファイルを選択してください"
            OpenFileDialog1.RestoreDirectory = True
            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.CheckPathExists = True
            'ダイアログを表示する
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                gDaialogFlag = False
                OpenFile(OpenFileDialog1.FileName)
            End If
        Catch ex As Exception
            mApp.Msg.Clear("プログレスバー")
            mApp.Msg.MessageOut("", "SBar", "")
            ErrorMessage(ex)
        Finally
            ' Resetting the flag in Finally covers cancel and error too, and CheckOtherProgramEdit
            ' then runs once the dialog is gone.
            gDaialogFlag = False
            CheckOtherProgramEdit()
        End Try

    End Sub
    Private Sub MnuFileSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        FileSave()
    End Sub
    ''' <summary>
    ''' Saves this window's document to its current path. A disabled window is skipped unless
    ''' vCompulsory is True, which lets the save-all command save the window it has just disabled.
    ''' </summary>
    Public Sub FileSave(Optional vCompulsory As Boolean = False)

        Try
            If Me.Enabled = False And vCompulsory = False Then Exit Sub
            If ToolStripSourceType.Text = "CSS" Then
                ' While the CSS selector box has focus, its text is validated first, and an
                ' invalid selector stops the save.
                If txtSelector.Focused Then
                    If SelectorValidating() = False Then
                        Exit Sub
                    End If
                End If
            End If
            gDaialogFlag = True
            '編集中のセルを、編集を終了してグリッドの値をオブジェクトに反映
            mApp.PropertyClass.GridProperty.EndEdit()

            Me.Enabled = False
            ' The selected node's panel is written into the tree before mApp.Save, so values
            ' edited in the panel are included in the file.
            SaveNodeAndPanel(TreeView1.SelectedNode)
            ' The path is read before saving; an empty path marks a new document, and after its
            ' first save it is added to gFileList as CSS or markup by its extension.
            Dim vPath = mApp.OpenFilePath
            If mApp.Save() Then
                mApp.Undo.UpdateFlag = False
                If vPath = "" Then
                    If Path.GetExtension(mApp.OpenFilePath).ToUpper = ".CSS" Then
                        gFileList.AddFile(mApp.OpenFilePath, AppFileListClass.enumFileType.eCss, Me.Tag)
                    Else
                        gFileList.AddFile(mApp.OpenFilePath, AppFileListClass.enumFileType.eMarkup, Me.Tag)
                    End If
                End If

                mUpdateFlag = False
                ' Reads as "if blank": the encoding and line-break labels get defaults only when
                ' they are still empty.
                If Not Trim(lblEncoding.Text) <> "" Then
                    lblEncoding.Text = "Shift_JIS"
                End If
                If Not Trim(lblNewLine.Text) <> "" Then
                    lblNewLine.Text = "CR LF"
                End If
                ' File watching is turned on after a successful save, so later outside changes to
                ' the saved file can be noticed.
                FileSystemWatcher1.EnableRaisingEvents = True
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            gDaialogFlag = False
            Me.Enabled = True
        End Try
    End Sub

    Private Sub mnuAllFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAllFileSave.Click
        Try
            gDaialogFlag = True

            Me.Enabled = False
            For Each frm As FormMarkupMain In gForms.Values
                frm.Focus()
                If Me Is frm Then
                    frm.FileSave(True)
                Else
                    frm.FileSave(False)
                End If
            Next
            Me.Focus()
        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            gDaialogFlag = False
            Me.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Saves under a new path in Shift_JIS. The old path is removed from gFileList and the new one
    ''' is added with the Tag read before saving; the encoding label is set and the changed-on-disk
    ''' status is cleared.
    ''' </summary>
    Private Sub mnuFileSaveAsSJIS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAsSJIS.Click
        Try
            gDaialogFlag = True
            '編集中のセルを、編集を終了してグリッドの値をオブジェクトに反映
            mApp.PropertyClass.GridProperty.EndEdit()

            Me.Enabled = False
            SaveNodeAndPanel(TreeView1.SelectedNode)
            Dim vPath = mApp.OpenFilePath
            Dim vTag As Integer = Me.Tag

            If mApp.SaveAs(System.Text.Encoding.GetEncoding("Shift_JIS")) = True Then
                mApp.Undo.UpdateFlag = False
                gFileList.RemoveFile(vPath)

                If Path.GetExtension(mApp.OpenFilePath).ToUpper = ".CSS" Then
                    gFileList.AddFile(mApp.OpenFilePath, AppFileListClass.enumFileType.eCss, vTag)
                Else
                    gFileList.AddFile(mApp.OpenFilePath, AppFileListClass.enumFileType.eMarkup, vTag)
                End If

                'ステータスバーの設定
                lblEncoding.Text = "Shift_JIS"
                If Not Trim(lblNewLine.Text) <> "" Then
                    lblNewLine.Text = "CR LF"
                End If
                mUpdateFlag = False
                StatusLabel1.BackColor = SystemColors.Control
                StatusLabel1.Text = ""
                ToolStripSplitButton1.Visible = False
            End If

        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            gDaialogFlag = False
            Me.Enabled = True
            CheckOtherProgramEdit()
        End Try
    End Sub
    Private Sub mnuFileSaveAsUTF8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAsUTF8.Click
        Try
            gDaialogFlag = True
            '編集中のセルを、編集を終了してグリッドの値をオブジェクトに反映
            mApp.PropertyClass.GridProperty.EndEdit()

            Me.Enabled = False
            SaveNodeAndPanel(TreeView1.SelectedNode)
            Dim vPath As String = mApp.OpenFilePath
            Dim vTag As Integer = Me.Tag

            ' UTF8Encoding(False) writes no byte order mark, which matches the "BOM無" label set
            ' below.
            If mApp.SaveAs(New System.Text.UTF8Encoding(False)) = True Then
                mApp.Undo.UpdateFlag = False
                gFileList.RemoveFile(vPath)

                If Path.GetExtension(mApp.OpenFilePath).ToUpper = ".CSS" Then
                    gFileList.AddFile(mApp.OpenFilePath, AppFileListClass.enumFileType.eCss, vTag)
                Else
                    gFileList.AddFile(mApp.OpenFilePath, AppFileListClass.enumFileType.eMarkup, vTag)
                End If

                'ステータスバーの設定
                lblEncoding.Text = "UTF-8 BOM無"
                If Not Trim(lblNewLine.Text) <> "" Then
                    lblNewLine.Text = "CR LF"
                End If

                mUpdateFlag = False
                StatusLabel1.BackColor = SystemColors.Control
                StatusLabel1.Text = ""
                ToolStripSplitButton1.Visible = False

            End If

        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            gDaialogFlag = False
            Me.Enabled = True
            CheckOtherProgramEdit()
        End Try
    End Sub
#End Region
#Region "ヘルプ"
    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim vFormAbout As FormAboutBox

        Try
            gDaialogFlag = True

            vFormAbout = New FormAboutBox
            vFormAbout.ShowDialog(Me)
        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            gDaialogFlag = False
            CheckOtherProgramEdit()
        End Try


    End Sub
    Private Sub mnuHelpIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpIndex.Click
        Try

            ' The help file is looked for in the application folder; on Windows it opens with its
            ' shell association, and a message names the missing path if the file is not found.
            If File.Exists(Path.Combine(CommonLibClass.GetAppPath(), "MarkupTree.chm")) Then
                If Environment.OSVersion.Platform = PlatformID.Unix Then
                    ' Mono 6.8 looks up xdg-open for Process.Start(file) but never starts it
                    System.Diagnostics.Process.Start("xdg-open", """" & Path.Combine(CommonLibClass.GetAppPath(), "MarkupTree.chm") & """")
                Else
                    System.Diagnostics.Process.Start(Path.Combine(CommonLibClass.GetAppPath(), "MarkupTree.chm"))
                End If
            Else
                MsgBox(Path.Combine(CommonLibClass.GetAppPath(), "MarkupTree.chm") & "が見つかりません。")
            End If

        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub
#End Region
#Region "ツール"
    Private Sub mnuLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolLibrary.Click
        Try

            ' A single library window is created on first use and reused; Show and Activate bring
            ' it to the front.
            If gFormLibrary Is Nothing Then
                gFormLibrary = New FormLibrary
            End If
            With gFormLibrary
                .Show()
                .Activate()
            End With

        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub
#End Region

    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        Try

            ' Opens a separate, empty editor window with its own state.
            Dim vFrm As New FormMarkupMain
            vFrm.Show()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

#Region "設定"
    Private Sub mnuToolSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolSetting.Click
        Dim vBefore As String
        Try
            gDaialogFlag = True
            ' The write-setting label text from before the dialog is put back after
            ' SetToolStripWriteSetting runs.
            vBefore = ToolStripWriteSetting.Text
            If gFormSetting Is Nothing Then
                gFormSetting = New FormSetting
            End If
            ' The shared settings form is pointed at this window's App each time, so it edits the
            ' window it was opened from.
            gFormSetting.App = mApp
            gFormSetting.ShowDialog()
            mApp.SetToolStripWriteSetting()
            ToolStripWriteSetting.Text = vBefore
        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            gDaialogFlag = False
            CheckOtherProgramEdit()
        End Try


    End Sub
    Private Sub mnuOpenConfigFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpenConfigFolder.Click

        Try


            ' Mono's shell start does not reach the desktop's opener, so on Linux xdg-open is
            ' started directly.
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                System.Diagnostics.Process.Start("xdg-open", """" & Path.GetDirectoryName(gIniFileName) & """")
            Else
                ' Opens the folder that holds the settings file in the system's file browser.
                System.Diagnostics.Process.Start(Path.GetDirectoryName(gIniFileName))
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
#End Region

#Region "ノードへのリンク"
    Private Sub linkTagPath_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkTagPath.LinkClicked
        Try


            ' The link's LinkData holds a node path; that node's panel is shown first and then the
            ' node is selected and scrolled into view. A path with no matching node leaves the
            ' panel and selection as they were.
            SaveAndShowNodeAndPanel(mApp.TreeCtrl.GetNodeFromPath(e.Link.LinkData.ToString))
            TreeView1.SelectedNode = mApp.TreeCtrl.GetNodeFromPath(e.Link.LinkData.ToString)
            If TreeView1.SelectedNode IsNot Nothing Then
                TreeView1.SelectedNode.EnsureVisible()
            End If

            TreeView1.Focus()

        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

#End Region

End Class
