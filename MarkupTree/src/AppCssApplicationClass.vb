' Provides the CSS editing mode of a tree-based editor. CSS text is tokenized and parsed, then
' handed to mDispTree to build TreeView nodes, whose panel data lives in mSetting under each
' node's key path. Load and paste both follow the same order: parse, then DispTreeBeforeProc, then
' DispTree. Saving and copying go back the other way: SaveFile walks the data recursively, using
' GetSelectorPath and SeparateSelector to rebuild full selectors, and WriteData sends the text
' either to a StringBuilder or to the open writer mFs. Context-menu clicks pass through
' ContextMenu_Click to ExecuteProc, and mLoadSourceNow is raised around programmatic tree changes.
Imports MarkupTreeLib.BelvoRo.VB
Imports System.Text

Public Class AppCssApplicationClass
    Inherits AppBaseApplicationClass

    ''' <summary>
    ''' Construction order matters: several later steps read colors or nodes through objects created
    ''' earlier in this constructor, so reordering these calls can leave a field still Nothing when
    ''' it is first used.
    ''' </summary>
    Sub New(vForm As FormMarkupMain, vText As TextBox)
        MyBase.New(vForm, vText)

        mForm = vForm
        ' mDispTree must exist before SetGridViewColumn and SetColor run, because both read their
        ' colors through mDispTree.GetColorInSettingType.
        mDispTree = New AppCssDispTreeClass(mForm, Me, mTreeCtrl, mMsg, mSetting)

        SetGridViewColumn(mForm.grdCssProperty)

        mFormIncrementalSearch = New FormIncrementalSearch

        ' The Top node's panel is stored into mSetting before ReIndex runs, so the index is built
        ' over data that already holds the Top entry.
        mTreeCtrl.SavePanelOfSelectedNode(mForm, mSetting, mTreeCtrl.GetNode("\\Top"))
        mDispTree.ReIndex()

        SetColor()

        ' The property grid handler gets the incremental-search form created just above, so that
        ' form must be created first.
        mPropertyClass = New AppCssPropertyClass(mForm, mForm.grdCssProperty, mFormIncrementalSearch, Me)

        ' The click delegate is kept in a field so that the same instance is registered with the
        ' custom menu.
        mContextMenuClick = AddressOf ContextMenu_Click
        mContextMenu = New AppCssMenuClass(mForm, Me, mTreeCtrl, mSetting, mForm.ImageList1)
        mContextMenu.AddCustomMenu(mContextMenuClick)
        mContextMenu.SetMainMenu()

        ' The menu object is cast to its base class to reach the ContextMenuStrip that the
        ' TreeView shows on right-click.
        mForm.TreeView1.ContextMenuStrip = CType(mContextMenu, BaseContextMenuClass).ContextMenuStrip

        ' These key handlers are removed again in Dispose through IdentTextRemoveHandler.
        IdentTextAddHandler(mForm.txtSelector)
        mForm.ErrorProvider1.SetIconAlignment(mForm.txtSelector, ErrorIconAlignment.MiddleRight)
        mForm.ErrorProvider1.SetIconPadding(mForm.txtSelector, 2)
    End Sub
    ''' <summary>@param prop name="DispTree"</summary>
    Public Overrides ReadOnly Property DispTree() As AppDispTreeInterface
        Get
            Return Me.mDispTree
        End Get
    End Property
    ''' <summary>@param prop name="CssClassList"</summary>
    Public Overrides ReadOnly Property CssClassList As AppCssClassListClass
        Get
            ' The CSS mode has no class list, so callers get Nothing here.
            Return Nothing
        End Get
    End Property
    ''' <summary>@param prop name="EmptyElement"</summary>
    Public Overrides ReadOnly Property EmptyElement As Hashtable
        Get
            ' The CSS mode keeps no empty-element table, so callers get Nothing here.
            Return Nothing
        End Get
    End Property
    ''' <summary>@funcction name="CopySource"</summary>
    ''' <funcction>指定したノードのコードの複製を作成します。</funcction>
    ''' <param name="vTreeNode">コードを複製するノードを指定します。</param>
    ''' <param name="vCheckMode">チェック状態の条件を指定します。新規作成時にSaveAs処理を呼び出す場合Trueを渡します。</param>
    Public Overrides Function CopySource(vTreeNode As TreeNode, vCheckMode As enumSaveFileCheckMode) As String
        ' Before serializing, the TreeView state and the currently shown panel are written into
        ' mSetting, so the copy includes edits that have not been stored yet. The result is the
        ' text of vTreeNode's subtree only.
        Dim lWrite As String
        Dim lTreeSetting As New TreeViewSaveLoadClass(mForm.TreeView1)

        lTreeSetting.TreeData = mSetting
        lTreeSetting.Save()
        mTreeCtrl.SavePanelOfSelectedNode(mForm, mSetting, mForm.TreeView1.SelectedNode)

        Dim lData As DataClass = mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(vTreeNode))
        ' Indent level 3 makes GetIndent(vIndentLevel - 3) equal zero at the copied node, so the
        ' copy starts unindented. A base level of LevelNo - 1 keeps ancestor selectors out of the
        ' copy. For example, for a node at LevelNo 4 the base is 3: the node's own selector is
        ' included, and its parent at level 3 is not.
        lWrite = SaveFile(lData, 3, lData.LevelNo - 1, vCheckMode, True)

        Return lWrite
    End Function
    ''' <summary>@funcction name="PasteSource"</summary>
    ''' <funcction>指定したテキストを解析し、ツリーを追加します。</funcction>
    ''' <param name="vTreeNode">ツリーに追加するノードの親ノードを渡します。</param>
    ''' <param name="vText">追加するソースを渡します。</param>
    Public Overrides Function PasteSource(vTreeNode As TreeNode, vText As String) As TreeNode
        ' Index -1 tells PasteSourceSub to append the parsed nodes as children of vTreeNode.
        mPasteNode = PasteSourceSub(-1, vTreeNode, vText)

        Return mPasteNode
    End Function
    ''' <summary>
    ''' vIndex is the position among vTreeNode's children where the pasted nodes go in; -1 appends
    ''' them instead.
    ''' </summary>
    Public Overrides Function InsertSourcePaste(vIndex As Integer, vTreeNode As TreeNode, vText As String, Optional vTopNodeName As String = "") As TreeNode
        mPasteNode = PasteSourceSub(vIndex, vTreeNode, vText)

        Return mPasteNode
    End Function
    ''' <summary>
    ''' If the parse fails, the error is shown, the tree is left unchanged and vTreeNode itself is
    ''' returned. If it succeeds, the tree is hidden and its painting suspended while DispTree adds
    ''' the nodes. The first returned node is then selected and its parent, or the Top node, is
    ''' expanded.
    ''' </summary>
    Private Function PasteSourceSub(vIndex As Integer, vTreeNode As TreeNode, vText As String) As TreeNode
        Dim PasteNode As TreeNode = vTreeNode

        mMsg.MessageOut("読み込み中...", "SBar")
        mMsg.Clear("プログレスバー")

        ' DoEvents lets the status-bar message paint before the parse blocks the UI thread.
        Application.DoEvents()

        ' SkipComment is turned off so that comments stay in the token stream instead of being
        ' dropped.
        Dim lToken As New StringTokenizerOfCssClass(vText)
        lToken.SkipComment = False
        ' The configured exclusion start and end markers are read from gConfig on every call, so a
        ' changed setting takes effect on the next paste.
        Dim lParse As New ParseOfCssClass(lToken, gConfig.Thread("Home").Thread("Css").Thread("CssType").Thread("txtCssExclusionStartString").DataValue("Text"), gConfig.Thread("Home").Thread("Css").Thread("CssType").Thread("txtCssExclusionEndString").DataValue("Text"))

        Dim ParseResult As Boolean

        Try
            lParse.AtRuleStringMode = True

            ' Any exception thrown while parsing is caught below and reported, and it turns into a
            ' False result instead of propagating.
            lParse.Entry()

            ParseResult = True
        Catch ex As Exception
            ErrorMessage(ex)
            ParseResult = False
        End Try

        If ParseResult = True Then
            ' The progress bar's maximum is set to the number of lines the tokenizer read.
            mMsg.SetMax("プログレスバー", lToken.LineCount)

            mForm.TreeView1.Visible = False
            mForm.TreeView1.BeginUpdate()
            mLoadSourceNow = True

            ' With -1, vTreeNode is the target and the nodes are added in eAdd mode. Otherwise the
            ' existing child at vIndex is the reference node for eInsert, so vIndex must be a
            ' valid child index there.
            If vIndex = -1 Then
                mDispTree.DispTreeBeforeProc(lParse.Data, vTreeNode, mForm.TreeView1, AppDispTreeInterface.AddMode.eAdd)
            Else
                mDispTree.DispTreeBeforeProc(lParse.Data, vTreeNode.Nodes(vIndex), mForm.TreeView1, AppDispTreeInterface.AddMode.eInsert)
            End If

            ' When DispTree returns Nothing, vTreeNode is selected below instead of a pasted node.
            PasteNode = mDispTree.DispTree()

            mForm.TreeView1.EndUpdate()

            If PasteNode Is Nothing Then
                mForm.TreeView1.SelectedNode = vTreeNode
            Else
                mForm.TreeView1.SelectedNode = PasteNode
            End If
            mForm.ShowNodeAndPanel(mForm.TreeView1.SelectedNode)

            ' The parent of the new selection is expanded; when the selection is a root node, the
            ' Top node is expanded instead.
            Dim lExpandNode As TreeNode = mTreeCtrl.GetNode("\\Top")
            If mForm.TreeView1.SelectedNode.Parent IsNot Nothing Then
                lExpandNode = mForm.TreeView1.SelectedNode.Parent
            End If
            mTreeCtrl.ExpandAllNode(lExpandNode)

            mForm.TreeView1.Visible = True
            mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
            mForm.TreeView1.Focus()
            ' mLoadSourceNow is raised and cleared only on the success path, so a failed parse
            ' leaves it untouched.
            mLoadSourceNow = False
        End If

        ' The status bar and progress bar are reset whether the parse succeeded or not.
        mMsg.Clear("プログレスバー")
        mMsg.MessageOut("", "SBar")

        Return PasteNode
    End Function
    ''' <summary>@param prop name="SetGridViewColumn"</summary>
    Public Overrides Sub SetGridViewColumn(vGridView As System.Windows.Forms.DataGridView)
        ' Column order is part of the data format: the property rows are stored under the keys
        ' "0", "1" and "2", meaning name, value and comment flag. GetTextOfAttribute and SaveFile
        ' read them by those indices.
        With vGridView
            .Columns.Clear()
            ' Turning off automatic column generation keeps the grid to exactly these three
            ' columns.
            .AutoGenerateColumns = False

            Dim lDtgCol0 As New DataGridViewMyColumn
            With lDtgCol0
                .Name = "PropertyName"
                .HeaderText = "プロパティ名"
            End With
            .Columns.Add(lDtgCol0)

            Dim lDtgCol1 As New DataGridViewMyColumn
            With lDtgCol1
                .Name = "PropertyValue"
                .HeaderText = "値"
            End With
            .Columns.Add(lDtgCol1)

            Dim lDtgCol2 As New DataGridViewCheckBoxColumn
            With lDtgCol2
                .Name = "Comment"
                .HeaderText = "コメント"
            End With
            .Columns.Add(lDtgCol2)

            .RowsDefaultCellStyle.BackColor = mDispTree.GetColorInSettingType("グリッドの偶数行")
            .AlternatingRowsDefaultCellStyle.BackColor = mDispTree.GetColorInSettingType("グリッドの奇数行")
        End With
    End Sub

    ''' <summary>
    ''' Runs when panel data is compared before and after an edit. If the field that matters for the
    ''' node's type has changed, a clone of the before-state is pushed to the undo list as a Change.
    ''' Tags other than the four listed never create an undo entry, and errors are reported here
    ''' instead of propagating.
    ''' </summary>
    Private Sub mTreeCtrl_eComparePanel(vBeforeData As DataClass, vAfterData As DataClass) Handles mTreeCtrl.eComparePanel
        Try
            Dim DataChanged As Boolean = False

            Select Case vBeforeData.DataValue("Tag")
                Case "SelectorType"
                    ' Selector panels are compared through one concatenated string covering the
                    ' child-selector flag, the selector text and every grid cell.
                    If GetTextOfAttribute(vBeforeData) <> GetTextOfAttribute(vAfterData) Then
                        DataChanged = True
                    End If
                Case "CommentType"
                    If vBeforeData.Thread("CommentType").Thread("txtComment").DataValue("Text") <> vAfterData.Thread("CommentType").Thread("txtComment").DataValue("Text") Then
                        DataChanged = True
                    End If
                Case "AtRuleType"
                    If vBeforeData.Thread("AtRuleType").Thread("txtAtRule").DataValue("Text") <> vAfterData.Thread("AtRuleType").Thread("txtAtRule").DataValue("Text") Then
                        DataChanged = True
                    End If
                Case "ExclusionType"
                    If vBeforeData.Thread("ExclusionType").Thread("txtExclusion").DataValue("Text") <> vAfterData.Thread("ExclusionType").Thread("txtExclusion").DataValue("Text") Then
                        DataChanged = True
                    End If
            End Select

            If DataChanged = True Then
                Dim lSaveLoad As New DataSaveLoadClass
                ' The undo entry is filed under the key path of the before-data, so undo can
                ' locate the node the entry belongs to.
                Dim lClone As DataClass = vBeforeData.Clone(False)
                lClone.ReStructure()
                mUndo.AddData(AppUndoClass.eBehavior.Change, lClone, vBeforeData.GetPathOfKey)
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Concatenates, with no separators, the child-selector flag, the selector text and each grid
    ''' row's three cells in key order. The result is used only for change detection. For example,
    ''' "True", "div" and one row ("color", "red", "False") give "TruedivcolorredFalse".
    ''' </summary>
    Private Function GetTextOfAttribute(vData As DataClass)
        Dim lWrite As New StringBuilder

        With vData
            With .Thread("SelectorType")
                lWrite.Append(.Thread("chkChildSelector").DataValue("Checked"))
                lWrite.Append(.Thread("txtSelector").DataValue("Text"))

                With .Thread("grdCssProperty").Thread("List")
                    For Each lKey As String In .Key
                        With .Thread(lKey)
                            lWrite.Append(.DataValue("0"))
                            lWrite.Append(.DataValue("1"))
                            lWrite.Append(.DataValue("2"))
                        End With
                    Next
                End With
            End With
        End With

        Return lWrite.ToString
    End Function

    ''' <summary>
    ''' Applies the current setting type's colors to the tree background, the Top node and the four
    ''' edit boxes. Each color is looked up by its setting name through mDispTree.
    ''' </summary>
    Public Overrides Sub SetColor()
        With mForm
            .TreeView1.BackColor = mDispTree.GetColorInSettingType("ツリーの背景")

            mTreeCtrl.GetNode("\\Top").ForeColor = mDispTree.GetColorInSettingType("ツリーのトップノード")

            .grdMarkupProperty.BackgroundColor = mDispTree.GetColorInSettingType("グリッドの背景")

            With .txtSelector
                .ForeColor = mDispTree.GetColorInSettingType("セレクタの文字")
                .BackColor = mDispTree.GetColorInSettingType("セレクタの背景")
            End With

            With .txtComment
                .ForeColor = mDispTree.GetColorInSettingType("コメントの文字")
                .BackColor = mDispTree.GetColorInSettingType("コメントの背景")
            End With

            With .txtAtRule
                .ForeColor = mDispTree.GetColorInSettingType("@ルールの文字")
                .BackColor = mDispTree.GetColorInSettingType("@ルールの背景")
            End With

            With .txtExclusion
                .ForeColor = mDispTree.GetColorInSettingType("解析除外文字の文字")
                .BackColor = mDispTree.GetColorInSettingType("解析除外文字の背景")
            End With
        End With
    End Sub
    ''' <summary>
    ''' Called with the name of a panel type; it clears that panel's edit controls. Names not listed
    ''' here are ignored, and errors are reported instead of propagating.
    ''' </summary>
    Private Sub mTreeCtrl_eInitializePanel(vName As String, vNode As TreeNode) Handles mTreeCtrl.eInitializePanel
        Try
            Select Case vName
                Case "TopType"
                    InitializeControlOnTopType(vNode)
                Case "SelectorType"
                    InitializeControlOnSelectorType(vNode)
                Case "CommentType"
                    InitializeControlOnCommentType(vNode)
                Case "AtRuleType"
                    InitializeControlOnAtRuleType(vNode)
                Case "ExclusionType"
                    InitializeControlOnExclusionType(vNode)
            End Select
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub InitializeControlOnTopType(ByRef vNode As TreeNode)
        ' For a new document mOpenFilePath is empty, so the label shows nothing.
        mForm.lblPath.Text = mOpenFilePath
    End Sub
    Private Sub InitializeControlOnSelectorType(vNode As TreeNode)
        With mForm
            ' The form's UpdateGrid flag is held at True while the grid is rebuilt, then put back
            ' to its earlier value.
            Dim CanPaint As Boolean = .UpdateGrid
            .UpdateGrid = True
            ' Rows go first: under Mono, clearing columns that still have rows loses the new-row
            ' line, and the last loaded row is then taken for it.
            .grdCssProperty.Rows.Clear()
            .grdCssProperty.Columns.Clear()
            ' The columns are created again after clearing, so the grid always has the
            ' three-column layout that the row keys "0" to "2" rely on.
            SetGridViewColumn(.grdCssProperty)
            .UpdateGrid = CanPaint
            .txtSelector.Text = ""
        End With
    End Sub
    Private Sub InitializeControlOnCommentType(vNode As TreeNode)
        mForm.txtComment.Text = ""
    End Sub
    Private Sub InitializeControlOnAtRuleType(vNode As TreeNode)
        mForm.txtAtRule.Text = ""
    End Sub
    Private Sub InitializeControlOnExclusionType(vNode As TreeNode)
        mForm.txtExclusion.Text = ""
    End Sub

    ''' <summary>@funcction name="LoadSource"</summary>
    ''' <funcction>指定されたパスのファイルを読み込みます。</funcction>
    ''' <param name="vFileName">ファイル名称を渡します。</param>
    ''' <param name="vSelectedNode">選択を指定するTreeNodeを渡します。</param>
    Public Overrides Function LoadSource(ByVal vFileName As String, ByVal vSelectedNode As TreeNode) As Boolean
        ' Loads a file: its encoding is detected, it is read whole, and it is parsed. On success
        ' the tree and mSetting are cleared and rebuilt, and the encoding is remembered for Save.
        ' On failure the earlier write-setting text is restored and no file counts as open. The
        ' undo list is cleared in both cases.
        Dim ParseResult As Boolean

        mMsg.MessageOut("読み込み中...", "SBar")
        mMsg.Clear("プログレスバー")

        Application.DoEvents()

        ' The undo list is cleared before parsing, so even a file that fails to parse discards the
        ' earlier undo history.
        mUndo.Clear()

        ' The path is set before parsing and reset to an empty string if parsing fails.
        mOpenFilePath = vFileName

        Dim lFs As New FileStreamClass
        lFs.Encoding = Sgry.EncodingAnalyzer.Analyze(vFileName, mBom)
        lFs.ReadToEnd(vFileName)
        ' The newline style of the loaded text is kept in mNewLine and handed to the writer in
        ' SaveSub, so a saved file keeps its original line endings.
        mNewLine = lFs.GetNewLineType(lFs.Data(0))

        '入力エンコーディングを取得
        Dim lReadEncoding As String = mForm.ToolStripWriteSetting.Text

        ' The whole file content, held in lFs.Data(0), is tokenized at once.
        Dim lToken As New StringTokenizerOfCssClass(lFs.Data(0))
        lToken.SkipComment = False
        Dim lParse As New ParseOfCssClass(lToken, gConfig.Thread("Home").Thread("Css").Thread("CssType").Thread("txtCssExclusionStartString").DataValue("Text"), gConfig.Thread("Home").Thread("Css").Thread("CssType").Thread("txtCssExclusionEndString").DataValue("Text"))

        Try
            lParse.AtRuleStringMode = True
            lParse.Entry()

            ParseResult = True
        Catch ex As Exception
            ErrorMessage(ex)
            ParseResult = False
        End Try

        If ParseResult = True Then
            ' The setting type is chosen from the file content and name only after a successful
            ' parse.
            SelectSettingType(lFs.Data(0), vFileName)

            With mForm.TreeView1
                .Visible = False
                .BeginUpdate()
                ' The nodes, mSetting and the previous-panel key are all reset together before the
                ' new document is built.
                .Nodes.Clear()
                mSetting.Clear()
                mTreeCtrl.PreviousPanelFullPathKey = ""

                mMsg.SetMax("プログレスバー", lToken.LineCount)

                mLoadSourceNow = True
                ' Node numbering starts again for the new document.
                mTreeCtrl.ResetNodeNo()
                ' Nothing as the target node together with eAdd builds the new document from the
                ' root; the file name is passed along as well.
                mDispTree.DispTreeBeforeProc(lParse.Data, Nothing, mForm.TreeView1, AppDispTreeInterface.AddMode.eAdd, vFileName)
                mDispTree.DispTree()

                With mForm.TreeView1
                    .EndUpdate()
                    ' If the given node is not taken as the selection, or is a node of the
                    ' cleared tree (Mono keeps such a node as selected), the first root node is
                    ' selected instead.
                    .SelectedNode = vSelectedNode
                    If .SelectedNode IsNot vSelectedNode OrElse .SelectedNode.TreeView Is Nothing Then
                        .SelectedNode = .Nodes(0)
                    End If
                    ' The selected node's subtree is expanded and scrolled into view before the
                    ' tree is shown again.
                    mTreeCtrl.ExpandAllNode(.SelectedNode)
                    .SelectedNode.EnsureVisible()
                    .Visible = True
                End With

                mLoadSourceNow = False

                ' The detected encoding is stored only after a successful load; Save reuses it for
                ' files that are already open.
                mEncoding = lFs.Encoding
            End With
        Else
            mForm.ToolStripWriteSetting.Text = lReadEncoding
            mOpenFilePath = ""
        End If

        mMsg.Clear("プログレスバー")
        mMsg.MessageOut("", "SBar")
        ' GetNodeCount(True) counts nodes at every depth, not only the roots.
        mMsg.MessageOut(mForm.TreeView1.GetNodeCount(True) & "ノード", "NodeCount")

        Return ParseResult
    End Function

    ''' <summary>@funcction name="Save"</summary>
    ''' <funcction>ファイルを上書き保存します。</funcction>
    Public Overrides Function Save() As Boolean
        ' A document that has never been saved goes through the Save As dialog with Shift_JIS as
        ' its encoding. Otherwise the file is rewritten in the encoding from the last load or
        ' save.
        If mOpenFilePath = "" Then
            Return SaveAs(System.Text.Encoding.GetEncoding("Shift_JIS"))
        Else
            Return SaveSub(mOpenFilePath, mEncoding)
        End If
    End Function
    ''' <summary>@funcction name="SaveAs"</summary>
    ''' <funcction>ファイルを保存する先を選択し、保存します。</funcction>
    Public Overrides Function SaveAs(ByVal vEncoding As System.Text.Encoding) As Boolean
        ' The dialog suggests a default name for a new document, or the current file name
        ' otherwise. Cancelling returns False and writes nothing.
        Dim lSaveFileDialog1 As New SaveFileDialog

        With lSaveFileDialog1
            If OpenFilePath = "" Then
                .FileName = "新規.css"
            Else
                .FileName = System.IO.Path.GetFileName(OpenFilePath)
            End If
            .Filter = "CSSファイル(*.css)|*.css|すべてのファイル(*.*)|*.*"
            .FilterIndex = 1
            .Title = "保存先のファイルを選択してください"
            .RestoreDirectory = True
            .OverwritePrompt = True
            .CheckPathExists = True
        End With

        If lSaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Return SaveSub(lSaveFileDialog1.FileName, vEncoding)
        Else
            Return False
        End If
    End Function
    ''' <summary>Returns False when the file was not written (question declined or error).</summary>
    Private Function SaveSub(ByVal vFilePath As String, ByVal vEncoding As System.Text.Encoding) As Boolean
        ' Writes the tree to vFilePath. If the file already exists, a backup is made and a
        ' temporary copy is kept, so the original can be moved back if writing fails. The
        ' confirmation question only appears when the first-save check setting is on, the file
        ' exists, and its path is not yet in the file history.
        Dim TempFilePath As String = ""

        Try
            ' The setting stores booleans as text, so it is compared with True.ToString, which is
            ' "True".
            If gConfig.Thread("Home").Thread("HomeType").Thread("chkFirstSaveCheck").DataValue("Checked") = True.ToString Then
                If IO.File.Exists(vFilePath) Then
                    If ExistsHistoryOfFilePath(vFilePath) = False Then
                        If CommonLibClass.QuestionBox("MarkupTreeで初めて上書きするファイルです。" & Environment.NewLine & "他のアプリケーションで作成したファイルをMarkupTreeで保存すると、ブラウザで表示したときに、レイアウトが崩れる恐れがあります。" & Environment.NewLine & "保存の前にバックアップを作成することをお勧めいたします。" & Environment.NewLine & Environment.NewLine & "保存してもよろしいですか？") = False Then
                            Return False
                        End If
                    End If
                End If

                ' The path is added to the history only when the first-save check setting is on,
                ' so the question is asked once per path.
                If ExistsHistoryOfFilePath(vFilePath) = False Then
                    InsertFileHistory(vFilePath)
                End If
            End If

            mMsg.MessageOut("保存中...", "SBar")
            Application.DoEvents()
            mForm.TreeView1.Focus()

            ' Watcher events are switched off before writing, so this write to vFilePath raises no
            ' events.
            mForm.FileSystemWatcher1.EnableRaisingEvents = False

            If IO.File.Exists(vFilePath) Then
                ' The temporary file sits in the same folder, with a name built by CreateFileName
                ' from "_Temp_" plus the file name.
                TempFilePath = IO.Path.GetDirectoryName(vFilePath) & "\" & FileSystemClass.CreateFileName("_Temp_" & IO.Path.GetFileName(vFilePath), IO.Path.GetDirectoryName(vFilePath))
                BackupFile(vFilePath)

                ' This copy of the original is what the Catch block moves back over vFilePath if
                ' writing fails.
                IO.File.Copy(vFilePath, TempFilePath)
            End If

            ' The writer uses the chosen encoding and the loaded newline style, and mEncoding
            ' takes the writer's encoding for later saves.
            mFs = New FileStreamClass(vFilePath, False, vEncoding, mNewLine)
            mEncoding = mFs.Encoding

            ' Writing starts at the root mSetting with indent 1 and base level 1. The root adds
            ' one level and the Top thread another, so top-level rules are written at indent 3,
            ' where GetIndent(3 - 3) gives no indentation.
            SaveFile(mSetting, 1, 1, enumSaveFileCheckMode.None)
            ' The writer is closed before the title and Top node are updated, so the file is
            ' complete on disk before the UI reports it as saved.
            mFs.CloseWriterHandle()
            mOpenFilePath = vFilePath
            mForm.Text = System.IO.Path.GetFileName(mOpenFilePath) & " - MarkupTree"
            mForm.TreeView1.Nodes("Top").Text = System.IO.Path.GetFileName(mOpenFilePath)
            mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)

            mDispTree.ReIndex(mForm.TreeView1.Nodes("Top"))

            ' The temporary copy is deleted only after the whole write has succeeded.
            If TempFilePath <> "" Then
                FileSystemClass.DeleteFile(TempFilePath)
            End If

            mMsg.Clear("プログレスバー")
            mMsg.MessageOut("", "SBar")
            Return True
        Catch ex As Exception
            If mFs IsNot Nothing Then mFs.CloseWriterHandle()
            mMsg.Clear("プログレスバー")
            mMsg.MessageOut("", "SBar")
            mMsg.MessageOut("ファイルの保存中にエラーが発生しました。変更した内容は保存されませんでした。" & Environment.NewLine & ex.Message, "Err")

            ' When a temporary copy exists, the partly written file is deleted and the copy is
            ' moved back to vFilePath.
            If IO.File.Exists(TempFilePath) Then
                If IO.File.Exists(vFilePath) Then
                    FileSystemClass.DeleteFile(vFilePath)
                End If
                FileSystemClass.MoveFile(TempFilePath, vFilePath)
            End If
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Recurses to the parent first, so selectors are collected root-first into vRetData. Only data
    ''' above vBaseLevel that holds SelectorType takes part, and a non-selector ancestor stops the
    ''' climb. In the checked modes, each level contributes only if its tree node's check matches. A
    ''' child-selector flag adds "&gt;" before the text. For example, body (level 3) with child div
    ''' flagged gives "body", "&gt;" and "div", which are joined as "body &gt; div".
    ''' </summary>
    Private Sub GetSelectorPath(vData As DataClass, vBaseLevel As Integer, vCheckMode As enumSaveFileCheckMode, vRetData As DataClass)
        ' The check state is read from the data's tree node on every call, so every data thread
        ' passed here needs a matching tree node.
        Dim lCheck As Boolean = mTreeCtrl.GetNodeFromPath(mTreeCtrl.GetTreeNodeFullPathFromThread(vData)).Checked

        With vData
            If .LevelNo > vBaseLevel Then
                If .Exists("SelectorType") = True Then
                    If .Parent IsNot Nothing Then
                        GetSelectorPath(.Parent, vBaseLevel, vCheckMode, vRetData)
                    End If

                    If vCheckMode = enumSaveFileCheckMode.TargetChecked Then
                        If lCheck = True Then
                            With .Thread("SelectorType")
                                If .Thread("chkChildSelector").DataValue("Checked") = "True" Then
                                    vRetData.AddData(">")
                                End If
                                vRetData.AddData(.Thread("txtSelector").DataValue("Text"))
                            End With
                        End If
                    ElseIf vCheckMode = enumSaveFileCheckMode.TargetNotChecked Then
                        If lCheck = False Then
                            With .Thread("SelectorType")
                                If .Thread("chkChildSelector").DataValue("Checked") = "True" Then
                                    vRetData.AddData(">")
                                End If
                                vRetData.AddData(.Thread("txtSelector").DataValue("Text"))
                            End With
                        End If
                    Else
                        With .Thread("SelectorType")
                            ' Only in this unfiltered mode is the existence of chkChildSelector
                            ' checked before it is read.
                            If .Exists("chkChildSelector") Then
                                If .Thread("chkChildSelector").DataValue("Checked") = "True" Then
                                    vRetData.AddData(">")
                                End If
                            End If
                            vRetData.AddData(.Thread("txtSelector").DataValue("Text"))
                        End With
                    End If
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Walks up the TreeView parents first, so vData gets selector texts in root-first order. Each
    ''' text is keyed by its node's data path. Nodes without SelectorType contribute nothing, but
    ''' the walk still continues through them.
    ''' </summary>
    Protected Overrides Sub GetNodePath(vTreeNode As TreeNode, vData As DataClass, Optional vClass As Boolean = False)
        If vTreeNode.Parent Is Nothing = False Then
            GetNodePath(vTreeNode.Parent, vData)
        End If

        Dim lData = mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(vTreeNode))
        If lData.Exists("SelectorType") = True Then
            With lData.Thread("SelectorType").Thread("txtSelector")
                ' The Parent.Parent of the txtSelector thread is the node's own data thread, and
                ' its key path is used as the entry key.
                vData.AddData(.DataValue("Text"), .Parent.Parent.GetPathOfKey)
            End With
        End If
    End Sub
    Public Overrides Sub CreateContextMenu(vTreeNode As TreeNode)
        mContextMenu.DisplayMenu(vTreeNode)
    End Sub

    ''' <summary>
    ''' The sender is read late-bound; the menu item's Name and Tag become ExecuteProc's name and
    ''' tag arguments.
    ''' </summary>
    Private Sub ContextMenu_Click(sender As Object, e As EventArgs)
        Try
            ExecuteProc(sender.name, sender.tag, sender)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns vSelectorName if it is not yet in index "i1" of vNode's data. Otherwise it tries a
    ''' two-digit suffix: "NewSelector", then "NewSelector01", "NewSelector02", and so on. The loop
    ''' only ends when a free name is found.
    ''' </summary>
    Private Function GetUniqueSelector(vNode As TreeNode, vSelectorName As String) As String
        Dim lData As DataClass = Setting.ThreadOfPath(TreeCtrl.GetFullPathOfKey(vNode))
        Dim NewSelectorName As String = vSelectorName
        Dim lFormatName As String = vSelectorName
        Dim lCount As Integer = 1
        Do
            If lData.ExistsOfIndexPath("i1", "\" & NewSelectorName) = False Then
                Return NewSelectorName
            End If
            NewSelectorName = lFormatName & Format(lCount, "00")
            lCount += 1
        Loop
    End Function

    ''' <summary>
    ''' Dispatches on vTag. The clicked item is disabled while its action runs, and each branch
    ''' passes it to MenuEnabled afterwards. Errors reset the status and progress bars and are
    ''' reported instead of propagating.
    ''' </summary>
    Public Overrides Sub ExecuteProc(vName As String, vTag As String, vMenuSender As Object)
        Try
            DirectCast(vMenuSender, ToolStripMenuItem).Enabled = False

            Select Case vTag
                ' "Insert" adds the new node as the last child of the right-clicked node, while
                ' the Prev and Next variants insert it as a sibling. mLoadSourceNow stays raised
                ' while the node is added and selected, and is cleared before the panel is saved
                ' and shown.
                Case "Insert", "PrevInsert", "NextInsert"
                    mLoadSourceNow = True
                    Dim lNewText As String

                    If vTag = "Insert" Then
                        lNewText = GetUniqueSelector(mContextMenu.TreeNode, "NewSelector")

                        mForm.TreeView1.SelectedNode = mTreeCtrl.AddNode(mContextMenu.TreeNode.Nodes, "Selector", lNewText, "Selector")
                    Else
                        Dim Offset As Integer = 0

                        If vTag = "NextInsert" Then
                            Offset = 1
                        End If

                        lNewText = GetUniqueSelector(mContextMenu.TreeNode.Parent, "NewSelector")

                        ' Offset 0 inserts before the right-clicked node and 1 inserts after it;
                        ' for a node at Index 2, NextInsert inserts at 3.
                        mForm.TreeView1.SelectedNode = mTreeCtrl.InsertNode(mContextMenu.TreeNode.Index + Offset, mContextMenu.TreeNode.Parent.Nodes, "Selector", lNewText, "Selector")
                    End If

                    MenuEnabled(vMenuSender)
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    ' The new name is recorded in index "i1", so the next GetUniqueSelector call
                    ' moves on to the next suffix.
                    Setting.ThreadOfPath(TreeCtrl.GetFullPathOfKey(mForm.TreeView1.SelectedNode)).AddIndex("i1", lNewText)
                    mForm.txtSelector.Text = lNewText
                    InsertNodeSub()

                    ' When the tree setting's insert-focus box is checked, the default text is
                    ' selected and focused so it can be typed over at once.
                    If GetTreeSetting().Thread("chkCssTreeInsertFocus").DataValue("Checked") = "True" Then
                        With mForm.txtSelector
                            .SelectAll()
                            .Focus()
                        End With
                    End If

                Case "CommentInsert", "PrevCommentInsert", "NextCommentInsert"
                    mLoadSourceNow = True
                    If vTag = "CommentInsert" Then
                        mForm.TreeView1.SelectedNode = mTreeCtrl.AddNode(mContextMenu.TreeNode.Nodes, "Comment", "コメント", "Comment")
                    Else
                        Dim Offset As Integer = 0

                        If vTag = "NextCommentInsert" Then
                            Offset = 1
                        End If

                        mForm.TreeView1.SelectedNode = mTreeCtrl.InsertNode(mContextMenu.TreeNode.Index + Offset, mContextMenu.TreeNode.Parent.Nodes, "Comment", "コメント", "Comment")
                    End If
                    MenuEnabled(vMenuSender)
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    mForm.txtComment.Text = "コメント"
                    InsertNodeSub()

                    If GetTreeSetting().Thread("chkCssTreeInsertFocus").DataValue("Checked") = "True" Then
                        With mForm.txtComment
                            .SelectAll()
                            .Focus()
                        End With
                    End If

                Case "AtRuleInsert", "PrevAtRuleInsert", "NextAtRuleInsert"
                    mLoadSourceNow = True
                    If vTag = "AtRuleInsert" Then
                        mForm.TreeView1.SelectedNode = mTreeCtrl.AddNode(mContextMenu.TreeNode.Nodes, "AtRule", "@;", "AtRule")
                    Else
                        Dim Offset As Integer = 0

                        If vTag = "NextAtRuleInsert" Then
                            Offset = 1
                        End If

                        mForm.TreeView1.SelectedNode = mTreeCtrl.InsertNode(mContextMenu.TreeNode.Index + Offset, mContextMenu.TreeNode.Parent.Nodes, "AtRule", "@;", "AtRule")
                    End If
                    MenuEnabled(vMenuSender)
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)

                    mForm.txtAtRule.Text = "@;"
                    InsertNodeSub()

                    If GetTreeSetting().Thread("chkCssTreeInsertFocus").DataValue("Checked") = "True" Then
                        With mForm.txtAtRule
                            .SelectAll()
                            .Focus()
                        End With
                    End If

                Case "ExclusionInsert", "PrevExclusionInsert", "NextExclusionInsert"
                    ' The default text of an exclusion node is the start marker and the end marker
                    ' on separate lines, which makes an empty region.
                    Dim lExString As String = gConfig.Thread("Home").Thread("Css").Thread("CssType").Thread("txtCssExclusionStartString").DataValue("Text") & mCarriageRetrun _
                    & gConfig.Thread("Home").Thread("Css").Thread("CssType").Thread("txtCssExclusionEndString").DataValue("Text")
                    mLoadSourceNow = True
                    If vTag = "ExclusionInsert" Then
                        mForm.TreeView1.SelectedNode = mTreeCtrl.AddNode(mContextMenu.TreeNode.Nodes, "Exclusion", lExString, "Exclusion")
                    Else
                        Dim Offset As Integer = 0

                        If vTag = "NextExclusionInsert" Then
                            Offset = 1
                        End If

                        mForm.TreeView1.SelectedNode = mTreeCtrl.InsertNode(mContextMenu.TreeNode.Index + Offset, mContextMenu.TreeNode.Parent.Nodes, "Exclusion", lExString, "Exclusion")
                    End If
                    MenuEnabled(vMenuSender)
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)

                    mForm.txtExclusion.Text = lExString
                    InsertNodeSub()

                    If GetTreeSetting().Thread("chkCssTreeInsertFocus").DataValue("Checked") = "True" Then
                        With mForm.txtExclusion
                            .SelectAll()
                            .Focus()
                        End With
                    End If
                Case "Undo"
                    DoUndo()
                    MenuEnabled(vMenuSender)

                Case "Delete"
                    ' The undo snapshot is taken before the node is removed, so undo can restore
                    ' it.
                    SetUndoDataOfDelete(AppUndoClass.eBehavior.Delete, mContextMenu.TreeNode)
                    DeleteNode(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender)

                Case "DeleteOnlyChecked"
                    SetUndoDataOfDelete(AppUndoClass.eBehavior.DeleteChecked, mContextMenu.TreeNode)
                    DeleteOnlyChecked(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender)

                Case "Cut"
                    ' Cut is Copy followed by Delete. An empty result clears the clipboard
                    ' instead, because Clipboard.SetText rejects empty text.
                    Dim Sel As String = CopySource(mContextMenu.TreeNode, enumSaveFileCheckMode.None)

                    If Sel.Length > 0 Then
                        Clipboard.SetText(Sel)
                    Else
                        Clipboard.Clear()
                    End If

                    SetUndoDataOfDelete(AppUndoClass.eBehavior.Delete, mContextMenu.TreeNode)
                    DeleteNode(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender)

                Case "CutOnlyChecked"
                    CutOnlyChecked(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender)

                ' The parent is selected first, with mLoadSourceNow raised, and its panel saved;
                ' only then are the parent's checked nodes cut.
                Case "ParentCutOnlyChecked"
                    mLoadSourceNow = True
                    mForm.TreeView1.SelectedNode = mContextMenu.TreeNode.Parent
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    CutOnlyChecked(mForm.TreeView1.SelectedNode)
                    MenuEnabled(vMenuSender)

                Case "Copy"
                    Dim Sel As String = CopySource(mContextMenu.TreeNode, enumSaveFileCheckMode.None)
                    If Sel.Length > 0 Then
                        Clipboard.SetText(Sel)
                    Else
                        Clipboard.Clear()
                    End If

                    MenuEnabled(vMenuSender)

                Case "CopyOnlyChecked"
                    CopyOnlyChecked(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender)

                Case "ParentCopyOnlyChecked"
                    mLoadSourceNow = True
                    mForm.TreeView1.SelectedNode = mContextMenu.TreeNode.Parent
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    ' This is the same node that was just selected above.
                    CopyOnlyChecked(mContextMenu.TreeNode.Parent)
                    MenuEnabled(vMenuSender)

                Case "Paste"
                    ' The undo snapshot is recorded before the paste, and the menu is rebuilt
                    ' afterwards for the same node.
                    SetUndoDataOfDelete(AppUndoClass.eBehavior.DeleteChecked, mContextMenu.TreeNode)
                    PasteSource(mContextMenu.TreeNode, Clipboard.GetText())
                    MenuEnabled(vMenuSender)
                    CreateContextMenu(mContextMenu.TreeNode)

                ' PrevPaste inserts at the node's own index, which places the text before it.
                ' NextPaste uses Index + 1, or -1 (append) when that is past the last child. For
                ' example, with 3 siblings and the node at Index 2, lIndex becomes 3, and 3 <= 3
                ' turns it into -1, so Nodes(vIndex) is never read out of range.
                Case "PrevPaste", "NextPaste"
                    SetUndoDataOfDelete(AppUndoClass.eBehavior.DeleteChecked, mContextMenu.TreeNode)
                    Dim lIndex As Integer = 0
                    If vTag = "NextPaste" Then
                        lIndex = mContextMenu.TreeNode.Index + 1

                        If mContextMenu.TreeNode.Parent.GetNodeCount(False) <= lIndex Then
                            lIndex = -1
                        End If
                    Else
                        lIndex = mContextMenu.TreeNode.Index
                    End If

                    InsertSourcePaste(lIndex, mContextMenu.TreeNode.Parent, Clipboard.GetText)
                    MenuEnabled(vMenuSender)
                    CreateContextMenu(mContextMenu.TreeNode)

                Case "AllCheck"
                    mTreeCtrl.CheckAllNode(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender)

                ' Checks the subtree of the node and of each following sibling, and stops after
                ' the first following sibling that was already checked, whose subtree is checked
                ' too. For siblings A (start), B, C (already checked) and D, the subtrees of A, B
                ' and C end up checked and D is left alone.
                Case "NextAllCheck"
                    Dim lNode As TreeNode = mContextMenu.TreeNode

                    While lNode Is Nothing = False
                        mTreeCtrl.CheckAllNode(lNode)
                        lNode = lNode.NextNode
                        If lNode IsNot Nothing AndAlso lNode.Checked = True Then
                            mTreeCtrl.CheckAllNode(lNode)
                            Exit While
                        End If
                    End While

                    MenuEnabled(vMenuSender)

                Case "AllUnCheck"
                    mTreeCtrl.UnCheckAllNode(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender)

                Case "CheckCondition"
                    ShowSelect(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender)

                Case "Expand"
                    mTreeCtrl.ExpandAllNode(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender)

                Case "Collapse"
                    mTreeCtrl.CollapseAllNode(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender)

                ' Up and Down record an undo snapshot, move the node by -1 or +1, then rebuild the
                ' menu.
                Case "Up"
                    SetUndoDataOfDelete(AppUndoClass.eBehavior.DeleteChecked, mContextMenu.TreeNode)
                    NodeMove(-1)
                    MenuEnabled(vMenuSender)
                    CreateContextMenu(mContextMenu.TreeNode)

                Case "Down"
                    SetUndoDataOfDelete(AppUndoClass.eBehavior.DeleteChecked, mContextMenu.TreeNode)
                    NodeMove(1)
                    MenuEnabled(vMenuSender)
                    CreateContextMenu(mContextMenu.TreeNode)

                Case "AttributeEditor"
                    ShowAttributeEditor(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender)
            End Select
        Catch ex As Exception
            mMsg.Clear("プログレスバー")
            mMsg.MessageOut("", "SBar")
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one data thread and then recurses into its children. The order per thread is selector
    ''' block, comment, at-rule, exclusion. In string mode the text is collected and returned;
    ''' otherwise it goes to mFs and "" is returned. Blocks are indented at vIndentLevel - 3 and
    ''' properties at vIndentLevel - 2.
    ''' </summary>
    Private Function SaveFile(vData As DataClass, vIndentLevel As Integer, vBaseLevel As Integer, vCheckMode As enumSaveFileCheckMode, Optional vSaveString As Boolean = False) As String
        Dim lSelectorData As New DataClass
        Dim lSB As StringBuilder = Nothing
        Dim lIndentString As String = ""
        Dim lWrite As Boolean = True

        If vSaveString Then lSB = New StringBuilder

        With vData
            If vCheckMode = enumSaveFileCheckMode.TargetChecked Then
                ' Check filtering applies only to threads whose ThreadType is "Node". A
                ' filtered-out thread skips only its own output; its children are still visited
                ' and judged on their own check state.
                If .Exists("ThreadType") AndAlso .DataValue("ThreadType") = "Node" Then lWrite = mTreeCtrl.GetNodeFromPath(mTreeCtrl.GetTreeNodeFullPathFromThread(vData)).Checked
            End If
            If vCheckMode = enumSaveFileCheckMode.TargetNotChecked Then
                If .Exists("ThreadType") AndAlso .DataValue("ThreadType") = "Node" Then lWrite = Not mTreeCtrl.GetNodeFromPath(mTreeCtrl.GetTreeNodeFullPathFromThread(vData)).Checked
            End If
            If lWrite Then
                If .Exists("SelectorType") Then
                    With .Thread("SelectorType")
                        If .Exists("grdCssProperty") Then
                            Dim lRetData As New DataClass
                            ' Ancestor selectors are joined with spaces, and SeparateSelector then
                            ' expands any comma groups before "{" is added.
                            GetSelectorPath(vData, vBaseLevel, vCheckMode, lRetData)
                            lSelectorData.AddData(SeparateSelector(lRetData.GetAllDataValue(" ")) & "{")

                            Dim lCount As Integer = 0
                            With .Thread("grdCssProperty").Thread("List")
                                For Each lKey As String In .Key
                                    With .Thread(lKey)
                                        ' Rows whose name and value are both empty are not
                                        ' written, but lCount below still counts them, so any row
                                        ' at all makes lCount greater than zero.
                                        If .DataValue("0").Length > 0 Or .DataValue("1").Length > 0 Then
                                            If .DataValue("2") = "True" Then
                                                lSelectorData.AddData(GetIndent(vIndentLevel - 2) & "/* " & .DataValue("0") & ":" & .DataValue("1") & "; */")
                                            Else
                                                lSelectorData.AddData(GetIndent(vIndentLevel - 2) & .DataValue("0") & ":" & .DataValue("1") & ";")
                                            End If
                                        End If
                                    End With
                                    lCount += 1
                                Next
                            End With

                            ' The block is written when the grid has at least one row, or when the
                            ' write setting has chkCssDontOutEmptyProperty set to "False". A
                            ' selector with no rows and the setting missing or "True" is left out
                            ' entirely.
                            If lCount > 0 OrElse (GetWriteSetting() IsNot Nothing AndAlso GetWriteSetting().Exists("chkCssDontOutEmptyProperty") AndAlso GetWriteSetting().Thread("chkCssDontOutEmptyProperty").DataValue("Checked") = "False") Then
                                lIndentString = mCarriageRetrun & GetIndent(vIndentLevel - 3) & "}" & mCarriageRetrun

                                ' With the default indent of two spaces per level, a top-level div
                                ' with one row ("color", "red") is written as "div{", then "
                                ' color:red;", then "}", joined by mCarriageRetrun.
                                WriteData(vSaveString, lSB, GetIndent(vIndentLevel - 3) & lSelectorData.GetAllDataValue(mCarriageRetrun) & lIndentString)
                            End If
                        End If
                    End With
                End If

                If .Exists("CommentType") Then
                    With .Thread("CommentType")
                        WriteData(vSaveString, lSB, GetIndent(vIndentLevel - 3) & "/*" & .Thread("txtComment").DataValue("Text") & "*/" & mCarriageRetrun)
                    End With
                End If

                If .Exists("AtRuleType") Then
                    With .Thread("AtRuleType")
                        WriteData(vSaveString, lSB, GetIndent(vIndentLevel - 3) & .Thread("txtAtRule").DataValue("Text") & mCarriageRetrun)
                    End With
                End If

                If .Exists("ExclusionType") Then
                    Dim lExclusionString As String = .Thread("ExclusionType").Thread("txtExclusion").DataValue("Text")

                    With gConfig.Thread("Home").Thread("Css").Thread("CssType")
                        ' The markers are matched literally through Regex.Escape. The start marker
                        ' is added only when the text does not already begin with it after
                        ' optional whitespace, and the end marker only when the text does not
                        ' already end with it in any case, as the tokenizer ends the region on it
                        ' in any case. Text "x" with markers S and E is written as S, x and E on
                        ' separate lines.
                        If System.Text.RegularExpressions.Regex.Match(lExclusionString, "^\s*" & System.Text.RegularExpressions.Regex.Escape(.Thread("txtCssExclusionStartString").DataValue("Text"))).Success = False Then
                            lExclusionString = .Thread("txtCssExclusionStartString").DataValue("Text") & mCarriageRetrun & lExclusionString
                        End If
                        If System.Text.RegularExpressions.Regex.Match(lExclusionString, System.Text.RegularExpressions.Regex.Escape(.Thread("txtCssExclusionEndString").DataValue("Text")) & "\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Success = False Then
                            lExclusionString = lExclusionString & mCarriageRetrun & .Thread("txtCssExclusionEndString").DataValue("Text")
                        End If
                    End With

                    WriteData(vSaveString, lSB, GetIndent(vIndentLevel - 3) & lExclusionString & mCarriageRetrun)
                End If
            End If

            ' The children are visited in key order. The pattern is not anchored, so any thread
            ' key containing one of these words is visited; a thread that holds none of the four
            ' type entries writes nothing.
            For Each lKey As String In .Key
                If System.Text.RegularExpressions.Regex.Match(lKey, "Selector.*|Comment.*|AtRule.*|Exclusion.*|Top").Success And .DataType(lKey) = DataClass.eDataType.Thread Then
                    If vSaveString Then
                        Dim lLevel As Integer
                        ' In string mode, children of the Top thread keep the same level. In file
                        ' mode they always get one more, because there the root mSetting supplies
                        ' the extra level above Top.
                        If vData.Exists("TopType") Then
                            lLevel = vIndentLevel
                        Else
                            lLevel = vIndentLevel + 1
                        End If
                        lSB.Append(SaveFile(.Thread(lKey), lLevel, vBaseLevel, vCheckMode, vSaveString))
                    Else
                        SaveFile(.Thread(lKey), vIndentLevel + 1, vBaseLevel, vCheckMode)
                    End If
                End If
            Next
        End With

        If vSaveString Then Return lSB.ToString
        Return ""
    End Function
    ''' <summary>
    ''' Splits on single spaces, splits each part on commas, and builds every combination in order.
    ''' For example, "ul,ol li" gives "ul li,ol li", and "a b,c" gives "a b,a c". A "&gt;" part
    ''' passes through as a part of its own.
    ''' </summary>
    Private Function SeparateSelector(aSelector As String) As String
        Dim lSelector As New List(Of List(Of String))

        ' The list starts with one empty combination, so the first part's pieces each begin a
        ' combination of their own.
        lSelector.Add(New List(Of String))

        For Each lText In aSelector.Split(New Char() {" "c})
            Dim lTempSelector As String() = lText.Split(New Char() {","c})
            Dim lNextSelector As New List(Of List(Of String))

            For Each lList In lSelector
                For Each lSTempText In lTempSelector
                    Dim lTempList As New List(Of String)
                    lTempList.AddRange(lList)
                    lTempList.Add(lSTempText)
                    lNextSelector.Add(lTempList)
                Next
            Next
            lSelector = lNextSelector
        Next

        Dim lRetList As New List(Of String)
        For Each lList In lSelector
            lRetList.Add(String.Join(" ", lList.ToArray))
        Next

        ' The combinations are joined by "," with no space after it.
        Return String.Join(",", lRetList.ToArray)
    End Function


    ''' <summary>
    ''' In string mode vSB must not be Nothing; otherwise mFs must already be open, which only
    ''' SaveSub arranges.
    ''' </summary>
    Private Sub WriteData(vSaveString As Boolean, vSB As StringBuilder, WriteString As String)
        If vSaveString Then
            vSB.Append(WriteString)
        Else
            mFs.WriteNow(WriteString)
        End If
    End Sub

    ''' <summary>
    ''' Returns "" when mNotIndent is set. Otherwise the indent is the configured length times
    ''' vLevel, as tabs or spaces. With no matching setting type it falls back to two spaces per
    ''' level. For example, length 4 with spaces at level 2 gives 8 spaces.
    ''' </summary>
    Private Function GetIndent(vLevel As Integer) As String
        If mNotIndent Then
            Return ""
        End If

        Dim SettingString As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        If SettingString.Length > 0 Then
            Dim lPath As String
            ' The settings path depends on the source-type box, so the Markup branch reads its
            ' setting list when that type is selected.
            If mForm.ToolStripSourceType.Text = "Markup" Then
                lPath = "\Home\Markup\SettingTypeList\"
            Else
                lPath = "\Home\Css\SettingTypeList\"
            End If
            With gConfig.ThreadOfPath(lPath).Thread(SettingString).Thread("CssWriteSetting").Thread("CssWriteSettingType")
                If .Thread("rdoCssIndentTab").DataValue("Checked") = "True" Then
                    Return StrDup(CInt(.Thread("txtCssIndentLength").DataValue("Text")) * vLevel, vbTab)
                Else
                    Return Space(CInt(.Thread("txtCssIndentLength").DataValue("Text")) * vLevel)
                End If
            End With
        Else
            Return Space(2 * vLevel)
        End If
    End Function
    ''' <summary>
    ''' Returns Nothing when no setting type matches or the CSS setting list is missing. The
    ''' empty-block test in SaveFile checks for that before reading.
    ''' </summary>
    Public Function GetWriteSetting() As DataClass
        Dim SettingString As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        If SettingString.Length > 0 AndAlso gConfig.ExistsOfPath("\Home\Css\SettingTypeList\") = True Then
            Return gConfig.ThreadOfPath("\Home\Css\SettingTypeList\").Thread(SettingString).Thread("CssWriteSetting").Thread("CssWriteSettingType")
        End If
        Return Nothing
    End Function
    Public Function GetTreeSetting() As DataClass
        Dim SettingString As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        If SettingString.Length > 0 AndAlso gConfig.ExistsOfPath("\Home\Css\SettingTypeList\") = True Then
            Return gConfig.ThreadOfPath("\Home\Css\SettingTypeList\").Thread(SettingString).Thread("CssTreeSetting").Thread("CssTreeSettingType")
        End If
        Return Nothing
    End Function

    Private Sub txtSelector_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

    ''' <summary>
    ''' インデントテキストボックスのイベントハンドラを追加します。
    ''' </summary>
    ''' <param name="vTextBox">対象のテキストボックスを指定します。</param>
    Public Overrides Sub IdentTextAddHandler(vTextBox As TextBox)
        ' The same methods must be passed to IdentTextRemoveHandler, because RemoveHandler only
        ' matches delegates built from the same methods on the same instance.
        AddHandler vTextBox.KeyUp, AddressOf txtSelector_KeyUp
        AddHandler vTextBox.PreviewKeyDown, AddressOf mIdentText_PreviewKeyDown
        AddHandler vTextBox.KeyPress, AddressOf mIdentText_KeyPress
    End Sub
    ''' <summary>
    ''' インデントテキストボックスのイベントハンドラを削除します。
    ''' </summary>
    ''' <param name="vTextBox">対象のテキストボックスを指定します。</param>
    Public Overrides Sub IdentTextRemoveHandler(vTextBox As TextBox)
        RemoveHandler vTextBox.KeyUp, AddressOf txtSelector_KeyUp
        RemoveHandler vTextBox.PreviewKeyDown, AddressOf mIdentText_PreviewKeyDown
        RemoveHandler vTextBox.KeyPress, AddressOf mIdentText_KeyPress
    End Sub
    ''' <summary>
    ''' Comment, at-rule and exclusion nodes return True; selector and Top nodes return False.
    ''' </summary>
    Public Overrides Function isEmptyElementByNode(vTreeNode As TreeNode, ByRef vEmptyElement As Hashtable) As Boolean
        Select Case vTreeNode.Tag
            Case "CommentType", "AtRuleType", "ExclusionType"
                Return True
        End Select
        Return False
    End Function
    ''' <summary>
    ''' mTreeDispLength keeps its earlier value when the tree setting has no length entry.
    ''' </summary>
    Public Overrides Sub SetTreeDispLength()
        If GetTreeSetting().Exists("txtCssTreeDispLength") = True Then
            mTreeDispLength = CInt(GetTreeSetting().Thread("txtCssTreeDispLength").DataValue("Text"))
        End If
    End Sub
    ''' <summary>
    ''' The selector box's handlers are removed before the base Dispose(True) runs, and finalization
    ''' is then suppressed.
    ''' </summary>
    Public Overrides Sub Dispose()
        IdentTextRemoveHandler(mForm.txtSelector)
        Dispose(True)

        GC.SuppressFinalize(Me)
    End Sub
End Class
