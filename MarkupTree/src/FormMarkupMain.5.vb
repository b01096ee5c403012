' Event handlers behind the main editing form, which shows a markup or CSS source as a tree with a
' detail panel for the selected node. Edits in the panel's text boxes and property grids flow back
' into the tree captions through the application object held in mApp, either at once or through
' Timer2, which waits for typing to pause. The mUpdateGrid flag is shared by these handlers: while
' it is True they ignore change events, so values the code itself writes into the grids and boxes
' are not taken as user edits. Files are opened by choosing or creating a form, picking the source
' type from the extension and loading into the tree's top node. The SQLite and web imports are not
' used by the code here.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Text
Imports System.Data.SQLite
Imports System.Web
Imports MarkupTreeLib.BelvoRo.VB

Partial Public Class FormMarkupMain
    Inherits Form

    ''' <summary>
    ''' Re-applies the chosen write setting to every node caption. mWriteSettingSelectedIndexChanged
    ''' stays True for the whole call and is reset in Finally, so it is cleared even on the early
    ''' exit when no application object exists yet.
    ''' </summary>
    Private Sub ToolStripWriteSetting_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripWriteSetting.SelectedIndexChanged
        Try
            mWriteSettingSelectedIndexChanged = True
            If mApp Is Nothing Then
                Exit Sub
            End If
            mApp.Msg.MessageOut("設定内容の適用中", "SBar", "")
            ' The form is disabled while all captions are rebuilt. On error, the Catch enables it
            ' again and clears the status text.
            Me.Enabled = False
            ' For markup, the attribute list and the empty-element setting are refreshed first, so
            ' the captions rebuilt on the next line already use the new setting.
            If ToolStripSourceType.Text = "Markup" Then
                mApp.DispTree.SetDispAttributeList()
                CType(mApp, AppMarkupApplicationClass).SetEmptyElementStting()
            End If
            mApp.DispTree.UpdateAllTreeNodeText("\Top")
            mApp.SetColor()
            Me.Enabled = True
            mApp.Msg.MessageOut("", "SBar", "")
        Catch ex As Exception
            ErrorMessage(ex)
            Me.Enabled = True
            StatusLabel1.Text = ""
        Finally
            mWriteSettingSelectedIndexChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' Gives a new markup property row an empty name and value and False in the third cell.
    ''' mUpdateGrid is raised around these writes so that CellValueChanged does not treat them as an
    ''' edit.
    ''' </summary>
    Private Sub grdMarkupProperty_DefaultValuesNeeded(sender As Object, e As DataGridViewRowEventArgs) Handles grdMarkupProperty.DefaultValuesNeeded
        Try
            mUpdateGrid = True
            e.Row.Cells(0).Value = ""
            e.Row.Cells(1).Value = ""
            e.Row.Cells(2).Value = False
            mUpdateGrid = False
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as the markup grid's DefaultValuesNeeded handler, but for new rows in the
    ''' CSS property grid.
    ''' </summary>
    Private Sub grdCssProperty_DefaultValuesNeeded(sender As Object, e As DataGridViewRowEventArgs) Handles grdCssProperty.DefaultValuesNeeded
        Try
            mUpdateGrid = True
            e.Row.Cells(0).Value = ""
            e.Row.Cells(1).Value = ""
            e.Row.Cells(2).Value = False
            mUpdateGrid = False
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the empty-element check box in step with the typed tag name, then schedules a caption
    ''' refresh through Timer2.
    ''' </summary>
    Private Sub txtTag_TextChanged(sender As Object, e As EventArgs) Handles txtTag.TextChanged
        Try
            If mUpdateGrid = True Then
                Exit Sub
            End If
            With CType(mApp, AppMarkupApplicationClass)
                ' This only runs when the empty-element slash mode is off. A tag name found in the
                ' application's empty-element list is then only allowed on a node without
                ' children; otherwise the user is told and the tag box is cleared.
                If .GetEmptyElementSlashMode = False Then
                    If .isEmptyElement(txtTag.Text, .EmptyElement) = True Then
                        If TreeView1.SelectedNode.GetNodeCount(False) > 0 Then
                            mApp.Msg.MessageOut("子ノードが存在するため空要素には変更できません。" & Environment.NewLine &
                                                "子ノードを削除してから変更してください。", "Err", "")
                            txtTag.Text = ""
                        Else
                            chkEmptyElement.Checked = True
                        End If
                    Else
                        chkEmptyElement.Checked = False
                    End If
                End If
            End With
            ' The node is remembered here so that Timer2_Tick can skip the refresh if the
            ' selection moves before the timer fires. Stop then Start restarts the wait, so a
            ' burst of keystrokes ends in one refresh.
            mChangeEventNode = TreeView1.SelectedNode
            With Timer2
                .Stop()
                .Start()
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves all the free-text boxes of the markup panel. It only arms the Timer2
    ''' delay, so captions are rebuilt after typing pauses rather than on every key.
    ''' </summary>
    Private Sub MarkupControls_TextChanged(sender As Object, e As EventArgs) Handles txtComment.TextChanged, txtText.TextChanged, txtScript.TextChanged, txtStyle.TextChanged, txtInnerScript.TextChanged, txtQuestion.TextChanged, txtExclamation.TextChanged, txtConditionalSection.TextChanged
        Try
            If mUpdateGrid = True Then
                Exit Sub
            End If
            mChangeEventNode = TreeView1.SelectedNode
            With Timer2
                .Stop()
                .Start()
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A grid cell edit updates the selected node's caption at once rather than through Timer2. The
    ''' root node, which has no parent, is never updated.
    ''' </summary>
    Private Sub grdMarkupProperty_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles grdMarkupProperty.CellValueChanged
        Try
            If mUpdateGrid = True Then
                Exit Sub
            End If
            If TreeView1.SelectedNode Is Nothing = False AndAlso TreeView1.SelectedNode.Parent Is Nothing = False Then
                mApp.DispTree.UpdateTreeNodeText(Me.mApp.TreeCtrl.GetFullPathOfKey(TreeView1.SelectedNode))
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub grdMarkupProperty_RowStateChanged(sender As Object, e As DataGridViewRowStateChangedEventArgs) Handles grdMarkupProperty.RowStateChanged
        Try
            If mUpdateGrid = True Then
                Exit Sub
            End If
            ' The caption goes to the node whose panel is shown: just after the selected node was
            ' deleted, the selection has moved on while the panel still holds the deleted node.
            If TreeView1.SelectedNode Is Nothing = False AndAlso TreeView1.SelectedNode.Parent Is Nothing = False Then
                mApp.DispTree.UpdateTreeNodeText(Me.mApp.TreeCtrl.PreviousPanelFullPathKey)
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' When SelectorValidating reports a duplicate, Cancel keeps the focus in the selector box
    ''' until the user enters a unique selector.
    ''' </summary>
    Sub txtSelector_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtSelector.Validating
        Try
            If SelectorValidating() = False Then
                e.Cancel = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Commits the selector text into the setting data and the parent's index. It returns False,
    ''' with no data changed, if another sibling already uses the text. It always returns True when
    ''' there is no application object or the selected node is not a selector node.
    ''' </summary>
    Function SelectorValidating() As Boolean
        If mApp Is Nothing Then
            Return True
        End If
        If TreeView1.SelectedNode.Tag <> "SelectorType" Then
            Return True
        End If
        With mApp.Setting.ThreadOfPath(Me.mApp.TreeCtrl.GetFullPathOfKey(TreeView1.SelectedNode))
            ' A duplicate exists only when the text differs from the stored one and the parent's
            ' current index reference has a Key thread that already holds the new text.
            ' Re-validating an unchanged selector therefore never counts as a clash with itself.
            If .Thread("SelectorType").Thread("txtSelector").DataValue("Text") <> txtSelector.Text _
            AndAlso .Parent.Index("i1").DataReference("CurrentRef").Exists("Key") _
            AndAlso .Parent.Index("i1").DataReference("CurrentRef").Thread("Key").Exists(txtSelector.Text) = True Then
                Dim vKeys As String = ""
                With .Parent.Index("i1").DataReference("CurrentRef").thread("Key")
                    ' Each existing key is listed on its own line in the error text, so the user
                    ' can see which selectors are already taken.
                    For Each vKey As String In .key
                        vKeys &= vKey & vbCrLf
                    Next
                End With
                ErrorProvider1.SetError(txtSelector, "同一のセレクタが存在します。" & vKeys)
                txtSelector.BackColor = Color.LightPink
                ToolTip1.SetToolTip(txtSelector, "同一のセレクタが存在します。")
                ToolTip1.Show("同一のセレクタが存在します。", txtSelector)
                ' The main menu and the tag path link stay disabled until a later validation
                ' passes and enables them again.
                MenuStrip1.Enabled = False
                linkTagPath.Enabled = False
                Return False
            End If
            ErrorProvider1.SetError(txtSelector, "")
            txtSelector.BackColor = SystemColors.Window
            ToolTip1.SetToolTip(txtSelector, "")
            MenuStrip1.Enabled = True
            linkTagPath.Enabled = True
            ' The old selector is read before AddData overwrites it, because ChangeIndex needs
            ' both values. For example, renaming "p" to "div" calls ChangeIndex("i1", "p", "div"),
            ' while a node with no index yet gets AddIndex("i1", "div").
            Dim vOldSelector As String = .Thread("SelectorType").Thread("txtSelector").DataValue("Text")
            If .Index("i1") Is Nothing Then
                .AddIndex("i1", txtSelector.Text)
            Else
                .ChangeIndex("i1", vOldSelector, txtSelector.Text)
            End If
            .Thread("SelectorType").Thread("txtSelector").AddData(txtSelector.Text, "Text")
        End With
        Return True
    End Function

    ''' <summary>
    ''' Runs the duplicate test on every keystroke, only to give feedback. Unlike
    ''' SelectorValidating, it writes nothing to the index or the data and does not cancel focus
    ''' changes.
    ''' </summary>
    Private Sub txtSelector_TextChanged(sender As Object, e As EventArgs) Handles txtSelector.TextChanged
        Try
            If mApp Is Nothing Then
                Exit Sub
            End If
            If mApp.Setting.ThreadOfPath(Me.mApp.TreeCtrl.GetFullPathOfKey(TreeView1.SelectedNode)) Is Nothing Then
                Exit Sub
            End If
            With mApp.Setting.ThreadOfPath(Me.mApp.TreeCtrl.GetFullPathOfKey(TreeView1.SelectedNode))
                If .Exists("SelectorType") = False Then
                    Exit Sub
                End If
                If .Thread("SelectorType").Thread("txtSelector").DataValue("Text") <> txtSelector.Text _
                AndAlso .Parent.Index("i1").DataReference("CurrentRef").Exists("Key") = True Then
                    Dim vResult As Object = .Parent.Index("i1").DataReference("CurrentRef").Thread("Key").Exists(Me.txtSelector.Text)
                    If vResult = True Then
                        ErrorProvider1.SetError(Me.txtSelector, "同一のセレクタが存在します。")
                        Me.txtSelector.BackColor = Color.LightPink
                        ToolTip1.SetToolTip(txtSelector, "同一のセレクタが存在します。")
                        ToolTip1.Show("同一のセレクタが存在します。", txtSelector)
                        linkTagPath.Enabled = False
                        ' This live check disables the application's context main menu. The
                        ' validating check disables MenuStrip1 instead.
                        mApp.ContextMenu.MainMenuEnabled(False)
                        Exit Sub
                    End If
                End If
                ErrorProvider1.SetError(txtSelector, "")
                Me.txtSelector.BackColor = SystemColors.Window
                ToolTip1.SetToolTip(txtSelector, "")
                MenuStrip1.Enabled = True
                linkTagPath.Enabled = True
                mApp.ContextMenu.MainMenuEnabled(True)
                mApp.ContextMenu.SetMainMenu()
            End With
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' txtSelector is also handled by txtSelector_TextChanged, so a selector keystroke both runs
    ''' the duplicate check and restarts the Timer2 delay.
    ''' </summary>
    Private Sub CssControls_TextChanged(sender As Object, e As EventArgs) Handles txtSelector.TextChanged, txtExclusion.TextChanged, txtAtRule.TextChanged
        Try
            If mUpdateGrid = True Then
                Exit Sub
            End If
            mChangeEventNode = TreeView1.SelectedNode
            With Timer2
                .Stop()
                .Start()
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updates the caption of the selected non-root node as soon as a CSS property cell changes.
    ''' </summary>
    Private Sub grdCssProperty_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles grdCssProperty.CellValueChanged
        Try
            If mUpdateGrid = True Then
                Exit Sub
            End If
            If TreeView1.SelectedNode Is Nothing = False AndAlso TreeView1.SelectedNode.Parent Is Nothing = False Then
                Dim vPath As String = Me.mApp.TreeCtrl.GetFullPathOfKey(TreeView1.SelectedNode)
                mApp.DispTree.UpdateTreeNodeText(vPath)
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the markup grid, the CSS grid's row state changes refresh the selected node's caption
    ''' and not the previous panel's path.
    ''' </summary>
    Private Sub grdCssProperty_RowStateChanged(sender As Object, e As DataGridViewRowStateChangedEventArgs) Handles grdCssProperty.RowStateChanged
        Try
            If mUpdateGrid = True Then
                Exit Sub
            End If
            If TreeView1.SelectedNode Is Nothing = False AndAlso TreeView1.SelectedNode.Parent Is Nothing = False Then
                Dim vPath As String = Me.mApp.TreeCtrl.GetFullPathOfKey(TreeView1.SelectedNode)
                mApp.DispTree.UpdateTreeNodeText(vPath)
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The timer is stopped first, so each pause in typing gives at most one tick. If the selection
    ''' changed since the last edit, the new node is left alone, because the edit belonged to the
    ''' node held in mChangeEventNode.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Try
            With Timer2
                .Stop()
            End With
            If (mChangeEventNode Is TreeView1.SelectedNode) = False Then
                Exit Sub
            End If

            SyncLock Me   '２重発生抑止
                If TreeView1.SelectedNode Is Nothing = False AndAlso TreeView1.SelectedNode.Parent Is Nothing = False Then
                    mApp.DispTree.UpdateTreeNodeText(Me.mApp.TreeCtrl.GetFullPathOfKey(TreeView1.SelectedNode))
                End If
            End SyncLock
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Switching between Markup and CSS throws away the whole tree and the old application object,
    ''' then builds a new one for the chosen type.
    ''' </summary>
    Private Sub ToolStripSourceType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripSourceType.SelectedIndexChanged
        Try
            TreeView1.Nodes.Clear()
            If mApp Is Nothing = False Then
                CType(mApp, AppBaseApplicationClass).Dispose()
                mApp = Nothing
            End If
            If ToolStripSourceType.Text = "Markup" Then
                mApp = New AppMarkupApplicationClass(Me, txtTag)
            Else
                mApp = New AppCssApplicationClass(Me, txtSelector)
            End If
            ' The top node is selected and shown, as Windows' TreeView selects it when it gets the
            ' focus, so the keyboard commands have a node at once.
            TreeView1.SelectedNode = TreeView1.Nodes(0)
            SaveAndShowNodeAndPanel(TreeView1.SelectedNode)
            If ToolStripSourceType.Text = "Markup" AndAlso Me.mApp Is Nothing = False Then
                mApp.DispTree.SetDispAttributeList()
            End If
        Catch ex As Exception
            ErrorMessage(ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' If the file is already open in any form, that form is brought to the front and nothing is
    ''' loaded. This form is reused only while its source type can still be changed and it has no
    ''' file open; otherwise a new form is shown and loads the file.
    ''' </summary>
    Private Sub OpenFile(ByVal vFileName As String)
        If gFileList.ExistsFile(vFileName) = True Then
            CType(gForms(CType(gFileList.FileList(vFileName).DataValue("FormNo"), Integer)), FormMarkupMain).BringToFront()
            Exit Sub
        End If
        If ToolStripSourceType.Enabled = True AndAlso
           mApp.OpenFilePath = "" Then
            OpenSub(Me, vFileName)
            Exit Sub
        End If
        Dim mFormMarkupMain As New FormMarkupMain
        mFormMarkupMain.Show()
        OpenSub(mFormMarkupMain, vFileName)
    End Sub

    ''' <summary>
    ''' The source type is chosen from the extension, compared in upper case so that ".css" and
    ''' ".CSS" both select CSS. The type box is then locked. It is unlocked again only if loading
    ''' fails, so the user can still pick a type.
    ''' </summary>
    Private Sub OpenSub(ByVal vFormMarkupMain As FormMarkupMain, ByVal vFileName As String)
        Try
            vFormMarkupMain.Enabled = False
            With vFormMarkupMain
                If IO.Path.GetExtension(vFileName).ToUpper = ".CSS" Then
                    .ToolStripSourceType.Text = "CSS"
                Else
                    .ToolStripSourceType.Text = "Markup"
                End If
                .ToolStripSourceType.Enabled = False
                If .LoadSource(vFileName) = True Then
                    If IO.Path.GetExtension(vFileName).ToUpper = ".CSS" Then
                        ' A successful load registers the file in the shared list together with
                        ' the form's Tag. OpenFile later reads this as "FormNo" to find the form
                        ' again.
                        gFileList.AddFile(vFileName, AppFileListClass.enumFileType.eCss, .Tag)
                    Else
                        gFileList.AddFile(vFileName, AppFileListClass.enumFileType.eMarkup, .Tag)
                    End If
                Else
                    .ToolStripSourceType.Enabled = True
                End If
                .lblEncoding.Text = .SetEncodingLabel(.App.Encoding, .App.Bom)
                ' Only CR LF, CR and LF are recognised. Any other newline leaves the label as it
                ' was.
                If .App.NewLine = vbCrLf Then
                    .lblNewLine.Text = "CR LF"
                ElseIf .App.NewLine = vbCr Then
                    .lblNewLine.Text = "CR"
                ElseIf .App.NewLine = vbLf Then
                    .lblNewLine.Text = "LF"
                End If
                .SaveAndShowNodeAndPanel(.TreeView1.SelectedNode)
                .TreeView1.Focus()
            End With
        Catch ex As Exception
            Throw ex
        Finally
            ' The target form is re-enabled in Finally, so a failed load does not leave it
            ' disabled.
            vFormMarkupMain.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds the status label for an encoding. It returns an empty string for Nothing or any
    ''' encoding not listed. UTF-8 is matched by code page 65001, so the BOM flag is only shown for
    ''' it. The other encodings are matched by object reference.
    ''' </summary>
    Private Function SetEncodingLabel(ByVal vEncode As System.Text.Encoding, ByVal vBom As Boolean) As String
        If vEncode Is Nothing Then
            Return ""
        End If
        If vEncode Is System.Text.Encoding.GetEncoding("Shift_JIS") Then
            Return "Shift-JIS"
        ElseIf vEncode Is System.Text.Encoding.Unicode Then
            Return "UTF-16"
        ElseIf vEncode Is System.Text.Encoding.BigEndianUnicode Then
            Return "UTF-16 BE"
        ElseIf vEncode.CodePage = 65001 Then
            If vBom Then
                Return "UTF-8 BOM有"
            Else
                Return "UTF-8 BOM無"
            End If
        ElseIf vEncode Is System.Text.Encoding.GetEncoding(51932) Then
            Return "EUC"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Loads the file into the tree control's "Top" node and returns the application's success
    ''' flag. OpenSub uses this flag to decide whether to register the file.
    ''' </summary>
    Public Function LoadSource(ByVal vFileName As String) As Boolean
        Return mApp.LoadSource(vFileName, mApp.TreeCtrl.GetNode("Top"))
    End Function

    Private Sub mnuUndo_Click(sender As Object, e As EventArgs) Handles mnuUndo.Click
        Try
            ' While any panel text box has focus, this menu command does nothing, so the
            ' tree-level undo does not run during text editing.
            If txtTag.Focused = True OrElse
               txtComment.Focused = True OrElse
               txtText.Focused = True OrElse
               txtSelector.Focused = True OrElse
               txtScript.Focused = True OrElse
               txtStyle.Focused = True OrElse
               txtAtRule.Focused = True OrElse
               txtExclusion.Focused = True OrElse
               txtInnerScript.Focused = True OrElse
               txtExclamation.Focused = True OrElse
               txtQuestion.Focused = True OrElse
               txtConditionalSection.Focused Then
                Exit Sub
            End If
            mApp.ExecuteProc("Undo", "Undo", sender)
            ' After an undo, the property grid is resized to fit the values that were put back.
            With mApp.PropertyClass.GridProperty
                .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                .AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub mnuOpenBrowser_Click(sender As Object, e As EventArgs) Handles mnuOpenBrowser.Click
        Try
            ' The path is passed as a file URL, so the shell opens it with whatever program
            ' handles that URL. Mono's shell start does not reach the desktop's opener, so on
            ' Linux xdg-open is started directly.
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                ' The quoted URL reaches xdg-open as a single argument, so paths with spaces stay
                ' whole.
                Process.Start("xdg-open", """file://" & mApp.OpenFilePath & """")
            Else
                Process.Start("file://" & mApp.OpenFilePath)
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This and the other checked-node commands below all start from the "Top" node, so they act on
    ''' the whole tree.
    ''' </summary>
    Private Sub mnuCutOnlyChecked_Click(sender As Object, e As EventArgs) Handles mnuCutOnlyChecked.Click
        Try
            mApp.CutOnlyChecked(TreeView1.Nodes("Top"))
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub mnuCopyOnlyChecked_Click(sender As Object, e As EventArgs) Handles mnuCopyOnlyChecked.Click
        Try
            mApp.CopyOnlyChecked(TreeView1.Nodes("Top"))
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub mnuAllCheck_Click(sender As Object, e As EventArgs) Handles mnuAllCheck.Click
        Try
            Me.mApp.CheckAllNode(Me.TreeView1.Nodes("Top"))
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub mnuAllUnCheck_Click(sender As Object, e As EventArgs) Handles mnuAllUnCheck.Click
        Try
            Me.mApp.UnCheckAllNode(Me.TreeView1.Nodes("Top"))
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub mnuCheckCondition_Click(sender As Object, e As EventArgs) Handles mnuCheckCondition.Click
        Try
            Me.mApp.ShowSelect(Me.TreeView1.Nodes("Top"))
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub mnuAttributeEditor_Click(sender As Object, e As EventArgs) Handles mnuAttributeEditor.Click
        Try
            Me.mApp.ShowAttributeEditor(Me.TreeView1.Nodes("Top"))
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reverts a tick on the empty-element box when the selected node has children, because an
    ''' empty element cannot contain child nodes.
    ''' </summary>
    Private Sub chkEmptyElement_CheckedChanged(sender As Object, e As EventArgs) Handles chkEmptyElement.CheckedChanged
        Try
            With chkEmptyElement
                If .Checked = True Then
                    If TreeView1.SelectedNode.GetNodeCount(False) > 0 Then
                        mApp.Msg.MessageOut("子ノードが存在するため空要素の指定はできません。", "Err", "")
                        .Checked = False
                    End If
                End If
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking the status label clears the current status message.
    ''' </summary>
    Private Sub StatusLabel1_DoubleClick(sender As Object, e As EventArgs) Handles StatusLabel1.DoubleClick
        mApp.Msg.MessageOut("", "SBar", "")
    End Sub

    ''' <summary>
    ''' Only Changed events are handled. mUpdateFlag is set, the status bar turns orange-red and the
    ''' split button offers "Reload" and "Cancel".
    ''' </summary>
    Private Sub FileSystemWatcher1_Changed(sender As Object, e As FileSystemEventArgs) Handles FileSystemWatcher1.Changed
        Select Case e.ChangeType
            Case IO.WatcherChangeTypes.Changed
                mUpdateFlag = True
                mApp.Msg.MessageOut("編集中のファイルが他のプログラムによって変更されました。", "SBar", "")
                Me.StatusLabel1.BackColor = Drawing.Color.OrangeRed
                With ToolStripSplitButton1
                    .Visible = True
                    ' The items are looked up by Name, so repeated change events do not add the
                    ' same choice twice.
                    If .DropDownItems.ContainsKey("Reload") = False Then
                        AddMenu(.DropDownItems, "Reload", "再読み込みする")
                    End If
                    If .DropDownItems.ContainsKey("Cancel") = False Then
                        AddMenu(.DropDownItems, "Cancel", "無視する")
                    End If
                    .Text = "どうしますか？"
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Creates a menu item, adds it to the given collection and wires its Click to mCustom01_Click.
    ''' The Name given here is what ContainsKey looks up. The mItem field is overwritten on each
    ''' call, so it only holds the most recently added item.
    ''' </summary>
    Protected Function AddMenu(ByVal vItems As ToolStripItemCollection,
                               ByVal vName As String, ByVal vText As String,
                               Optional ByVal vTag As String = "",
                               Optional ByVal vImageKey As String = "",
                               Optional ByVal vShortCutkeys As Keys = Keys.None) As ToolStripMenuItem
        mItem = New ToolStripMenuItem
        vItems.Add(mItem)
        With mItem
            .Name = vName
            .Text = vText
            .Tag = vTag
            ' An image key is assigned only when one is given. Shortcut keys default to Keys.None.
            If vImageKey <> "" Then
                .ImageKey = vImageKey
            End If
            .ShortcutKeys = vShortCutkeys
        End With
        AddHandler mItem.Click, AddressOf mCustom01_Click
        Return mItem
    End Function

End Class
