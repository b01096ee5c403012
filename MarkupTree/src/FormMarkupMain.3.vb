' Main editor window that, on construction, registers itself in the shared form table, prepares
' settings, database connections, shared library objects and a product ID check. Form events then
' act on that check and on the dialog flag: the window may close itself at load, may ask to save
' on closing, and on closing the last window it releases shared resources and exits. Dropped files
' with markup, text or style extensions are opened, and text dropped on the tree is pasted or
' inserted at the target node. A drag that started in this program is only recorded in shared drag
' globals rather than applied here.
Partial Public Class FormMarkupMain
    Inherits System.Windows.Forms.Form

    Private mControlList As New MarkupTreeLib.BelvoRo.VB.DataClass
    ''' <summary>
    ''' Read when text is dropped on the tree: when True, the drop pastes into the target node
    ''' instead of inserting beside it.
    ''' </summary>
    Private mDragShiftKey As Boolean = False
    Private mMouseDownPoint As Point = Point.Empty
    ''' <summary>
    ''' Starts True and is lowered by the startup check or by any startup exception; while False,
    ''' Load closes the window and the closing handlers skip all saving and cleanup.
    ''' </summary>
    Private mFlgProductIdOK As Boolean = True
    Private mUpdateFlag As Boolean = False
#Region "プロパティ"
    Public Property UpdateGrid() As Boolean
        Get
            Return mUpdateGrid
        End Get
        Set(ByVal value As Boolean)
            mUpdateGrid = value
        End Set
    End Property

    Public Property WriteSettingSelectedIndexChanged() As Boolean
        Get
            Return Me.mWriteSettingSelectedIndexChanged
        End Get
        Set(ByVal value As Boolean)
            Me.mWriteSettingSelectedIndexChanged = value
        End Set
    End Property

    Public ReadOnly Property App() As AppApplicationInterface
        Get
            Return Me.mApp
        End Get
    End Property
#End Region
#Region "メソッド"

    ''' <summary>
    ''' Builds the controls first, then registers the form under the current shared form number,
    ''' which is also stored in Tag so FormClosed can remove it. For example, if the shared number
    ''' is 3, this form is keyed and tagged 3 and the next window gets 4.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Try
            gForms.Add(gFormNo, Me)
            Me.Tag = gFormNo
            gFormNo += 1
            SetIniFile()
            ConnectDB()
            ' The library and font objects are shared by every window, so only the first window
            ' creates them and loads the font list.
            If gAppLibrary Is Nothing Then
                gAppLibrary = New BelvoRo.VB.AppLibraryClass
            End If
            If gFontClass Is Nothing Then
                gFontClass = New MarkupTreeLib.BelvoRo.VB.FontClass
                gFontClass.GetFontList()
            End If
            mFlgProductIdOK = AppProductIdClass.CheckProductIDStartup()
        Catch ex As Exception
            MsgBox("起動時の処理でエラーが発生しました。" & Environment.NewLine & ex.Message)
            mFlgProductIdOK = False
        End Try
    End Sub

    ''' <summary>
    ''' Checks for outside changes first, then titles the active window with the full path. For
    ''' site\index.html the title becomes "site\index.html - MarkupTree", while Deactivate shortens
    ''' it to "index.html - MarkupTree".
    ''' </summary>
    Private Sub FormMarkupMain_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        CheckOtherProgramEdit()
        If mApp IsNot Nothing Then
            If mApp.OpenFilePath = "" Then
                Me.Text = "MarkupTree"
            Else
                Me.Text = mApp.OpenFilePath & " - MarkupTree"
            End If
        End If
    End Sub

    Private Sub FormMarkupMain_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        If mApp IsNot Nothing Then
            If mApp.OpenFilePath = "" Then
                Me.Text = "MarkupTree"
            Else
                Me.Text = System.IO.Path.GetFileName(mApp.OpenFilePath) & " - MarkupTree"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while the dialog flag is set. The flag is cleared before the prompt, so each
    ''' outside change is asked about once even if the user answers No. The status label and split
    ''' button are reset whatever the answer.
    ''' </summary>
    Public Sub CheckOtherProgramEdit()
        If gDaialogFlag Then
        Else
            If mUpdateFlag Then
                mUpdateFlag = False
                If MsgBox("編集中のファイルが他のプログラムによって変更されました。" & Environment.NewLine & "再読み込みしますか？" & Environment.NewLine & "編集中の内容は破棄されます。", MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.Yes Then
                    Reload()
                End If
                Me.StatusLabel1.BackColor = System.Drawing.SystemColors.Control
                Me.StatusLabel1.Text = ""
                Me.ToolStripSplitButton1.Visible = False

            End If
        End If
    End Sub


#End Region

#Region "イベント処理"

    ''' <summary>
    ''' Prompts only when the product check passed, the dialog flag is off and the selector has no
    ''' error. The selected node is processed before the undo update flag is read.
    ''' </summary>
    Private Sub FormMarkupMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If mFlgProductIdOK = False Then
            Else
                If gDaialogFlag Then
                Else
                    If Me.ErrorProvider1.GetError(Me.txtSelector) = "" Then
                        SaveAndShowNodeAndPanel(Me.TreeView1.SelectedNode)
                        Dim vPath As String = mApp.OpenFilePath
                        ' An unsaved document is named with the Japanese "new file" text in the
                        ' prompt.
                        If vPath = "" Then
                            vPath = "新規ファイル"
                        Else
                            vPath = System.IO.Path.GetFileName(vPath)
                        End If
                        If mApp.Undo.UpdateFlag Then
                            Me.Focus()
                            Select Case MsgBox(vPath & "は更新されています。保存しますか？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "MarkupTree")
                                Case MsgBoxResult.Yes
                                    ' A failed save keeps the window open, just as Cancel does.
                                    If mApp.Save Then
                                    Else
                                        e.Cancel = True
                                    End If
                                Case MsgBoxResult.No
                                    'なにもしない
                                Case MsgBoxResult.Cancel
                                    e.Cancel = True
                            End Select
                        End If
                    Else
                        ' A selector error blocks closing entirely, with no save prompt.
                        mApp.Msg.MessageOut("セレクタの内容にエラーがあるため終了できません。", "Err", "")
                        e.Cancel = True
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A failed product check or a set dialog flag closes the window before any layout or file work
    ''' is done.
    ''' </summary>
    Private Sub FromMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            If mFlgProductIdOK = False Then
                Me.Close()
                Exit Sub
            End If
            If gDaialogFlag Then
                Me.Close()
                Exit Sub
            End If
            ' The size is fixed first, then LoadFormSetting is called to apply the stored form
            ' settings.
            With Me.SplitContainer1
                .Panel1MinSize = 200
                .Panel2MinSize = 200
                .SplitterDistance = 160
            End With
            Me.Width = 640
            Me.Height = 460
            SetToolStripSourceType()
            LoadFormSetting(Me, Me.SplitContainer1, Me.SplitContainer2)
            If gCommand IsNot Nothing Then
                With gCommand.File
                    For Each vKey As String In .Key
                        ' Only command-line files with the extensions .HTM, .HTML, .TXT, .XML or
                        ' .CSS that exist on disk are opened. Extensions are upper-cased, so
                        ' "Index.Html" matches while "a.xhtml" is skipped.
                        If System.IO.Path.GetExtension(.DataValue(vKey)).ToUpper = ".HTM" Or
                        System.IO.Path.GetExtension(.DataValue(vKey)).ToUpper = ".HTML" Or
                        System.IO.Path.GetExtension(.DataValue(vKey)).ToUpper = ".TXT" Or
                        System.IO.Path.GetExtension(.DataValue(vKey)).ToUpper = ".XML" Or
                        System.IO.Path.GetExtension(.DataValue(vKey)).ToUpper = ".CSS" Then
                            If System.IO.File.Exists(.DataValue(vKey)) Then
                                OpenFile(.DataValue(vKey))
                            End If
                        End If
                    Next
                End With
            End If
            ' Cleared after use so that windows opened later do not reopen the same command-line
            ' files.
            gCommand = Nothing
            ' The timers start only after any command-line files have been opened.
            Me.Timer1.Enabled = True
            Me.Timer2.Enabled = True
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' On a normal close this window's file entry is removed and its application object is
    ''' disposed. When this was the last registered form, the shared library form is closed, both
    ''' SQL connections are dropped and the application exits.
    ''' </summary>
    Private Sub FormConfig_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If mFlgProductIdOK = False Then
            Else
                If gDaialogFlag Then
                    ' Dialog-mode windows only leave the form table and skip the file and settings
                    ' work.
                    gForms.Remove(Me.Tag)
                Else
                    mApp.CloseIncrementalSearchForm()

                    gFileList.RemoveFile(mApp.OpenFilePath)
                    If mApp IsNot Nothing Then
                        CType(mApp, AppBaseApplicationClass).Dispose()
                        mApp = Nothing
                        GC.Collect()
                    End If

                    ' Settings are saved before the form is removed from the table, so the last
                    ' window's layout is still written before the application exits.
                    SaveFormSetting(Me, Me.SplitContainer1, Me.SplitContainer2)
                    gForms.Remove(Me.Tag)
                    If gForms.Count = 0 Then
                        If gFormLibrary Is Nothing = False Then
                            gFormLibrary.Close()
                        End If
                        gSqlLib.Disconnect()
                        gSqlWork.Disconnect()
                        Application.Exit()
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Public Sub SetToolStripSourceType()
        Me.ToolStripSourceType.Items.Add("Markup")
        Me.ToolStripSourceType.Items.Add("CSS")
        Me.ToolStripSourceType.Text = "Markup"
    End Sub

    Private Sub FormMarkupMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.F1 Then
                Me.TreeView1.Focus()
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub FormMarkupMain_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        Try
            ' Only file drops are accepted on the form, as a copy.
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub FormMarkupMain_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        Try
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                FileDrop(e)
            End If
        Catch ex As Exception
            ' The progress bar and status bar are cleared here. The error text is shown from a new
            ' thread so the drop handler can return without waiting for the message to be
            ' dismissed.
            mApp.Msg.Clear("プログレスバー")
            mApp.Msg.MessageOut("", "SBar", "")
            Dim vThread1 As New System.Threading.Thread(AddressOf ErrorMessageInDragDrop)
            vThread1.Start(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Text drops go into the tree, and anything else is handled as a file drop. A drop on the
    ''' dragged node itself or on one of its children is refused.
    ''' </summary>
    Private Sub TreeView1_DragDrop(sender As Object, e As DragEventArgs) Handles TreeView1.DragDrop
        Try

            If e.Data.GetDataPresent(GetType(System.String)) Then
                MarkupTreeLib.BelvoRo.VB.ImageListClass.ImageList_DragShowNolock(False)
                Dim vDropText As String
                Dim vTree As TreeView = CType(sender, TreeView)
                Dim vTargetNode As TreeNode

                vDropText = e.Data.GetData(GetType(System.String))

                'ドロップした先にあるノードを取得する
                vTargetNode = vTree.GetNodeAt(vTree.PointToClient(New Point(e.X, e.Y)))

                If vTargetNode IsNot Nothing Then
                    'ドラックスタート時のデータより以下の条件をチェック
                    '・移動先ノードの判定
                    '    （ドロップカーソルの位置が移動元と一致している）
                    '    （ドロップカーソルの位置が移動元の子供）
                    If mDragNode Is Nothing Or (vTargetNode IsNot mDragNode AndAlso Not MarkupTreeLib.BelvoRo.VB.TreeAndPanelContorlClass.IsChildNode(mDragNode, vTargetNode)) Then
                        ' Shift, or a target named "Top", means paste into the target node;
                        ' otherwise the text is inserted at the target's index under its parent.
                        If mDragShiftKey Or vTargetNode.Name = "Top" Then
                            ' Pasting into a node that counts as an empty element is refused, but
                            ' the "Top" node is never checked for this.
                            If vTargetNode.Name <> "Top" _
                            AndAlso mApp.isEmptyElementByNode(vTargetNode, mApp.EmptyElement) Then
                                e.Effect = DragDropEffects.None
                                gDragAction = enumDragAction.eNone
                            Else
                                ' With no node being dragged, the text is applied here at once.
                                ' Otherwise the action, target, text and this form are stored in
                                ' the shared drag globals and nothing is changed in this handler.
                                If mDragNode Is Nothing Then
                                    App.PasteSource(vTargetNode, vDropText)
                                Else
                                    gDragAction = enumDragAction.ePaste
                                    gDragTarget = vTargetNode
                                    gDragSourceString = vDropText
                                    gDropForm = Me
                                End If
                            End If
                        Else
                            If mDragNode Is Nothing Then
                                App.InsertSourcePaste(vTargetNode.Index, vTargetNode.Parent, vDropText, "")
                            Else
                                gDragAction = enumDragAction.eInsert
                                gDragTarget = vTargetNode
                                gDragSourceString = vDropText
                                gDropForm = Me
                            End If
                        End If
                    Else
                        e.Effect = DragDropEffects.None
                        gDragAction = enumDragAction.eNone
                    End If
                Else
                    e.Effect = DragDropEffects.None
                    gDragAction = enumDragAction.eNone
                End If
                MarkupTreeLib.BelvoRo.VB.ImageListClass.ImageList_DragShowNolock(True)
                ' The dragged node is cleared after every text drop, accepted or refused.
                mDragNode = Nothing
            Else
                FileDrop(e)
            End If
        Catch ex As Exception
            mApp.Msg.Clear("プログレスバー")
            mApp.Msg.MessageOut("", "SBar", "")
            Dim vThread1 As New System.Threading.Thread(AddressOf ErrorMessageInDragDrop)
            vThread1.Start(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens each dropped file whose extension, once upper-cased, is .HTM, .HTML, .TXT, .XML or
    ''' .CSS. Other files in the same drop are skipped without a message.
    ''' </summary>
    Private Sub FileDrop(e As DragEventArgs)
        Dim vFileName As String
        Dim vDropFiles() As String = e.Data.GetData(DataFormats.FileDrop, False)
        For Each vFileName In vDropFiles
            If System.IO.Path.GetExtension(vFileName).ToUpper = ".HTM" Or
            System.IO.Path.GetExtension(vFileName).ToUpper = ".HTML" Or
            System.IO.Path.GetExtension(vFileName).ToUpper = ".TXT" Or
            System.IO.Path.GetExtension(vFileName).ToUpper = ".XML" Or
            System.IO.Path.GetExtension(vFileName).ToUpper = ".CSS" Then
                OpenFile(vFileName)
            End If
        Next
    End Sub

    Private Sub ErrorMessageInDragDrop(vMessage As String)
        mApp.Msg.MessageOut(vMessage, "Err", "")
    End Sub

    ''' <summary>
    ''' File drags are accepted as copies. Any other drag is passed to ImageList_DragEnter with the
    ''' cursor position taken relative to the form's top-left corner; for a cursor at X=500 on a
    ''' form whose Left is 100, X becomes 400.
    ''' </summary>
    Private Sub TreeView1_DragEnter(sender As Object, e As DragEventArgs) Handles TreeView1.DragEnter
        Try
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.Copy
            Else
                Me.PointToClient(Cursor.Position)
                MarkupTreeLib.BelvoRo.VB.ImageListClass.ImageList_DragEnter(Me.Handle, Cursor.Position.X - Me.Left, Cursor.Position.Y - Me.Top)
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

#End Region

End Class
