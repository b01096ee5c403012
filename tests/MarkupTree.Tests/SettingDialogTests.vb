Imports System.IO
Imports System.Reflection

''' <summary>
''' The settings dialog (ツール › 設定): its panels, the settings tree's context menu, the panel
''' checks, and what 保存 and キャンセル leave in MarkupTree.xml and in the main windows.
''' Every test puts the settings file back as it found it, since the test run shares one.
''' </summary>
Public Class SettingDialogTests

    ''' <summary>
    ''' Opens the dialog from the main window's menu as a user does, and runs vAction on it once it
    ''' is shown. vAction ends with a click on 保存 or キャンセル; if it fails, the dialog is
    ''' cancelled and the failure rethrown.
    ''' </summary>
    Private Sub InSettingDialog(vMain As FormMarkupMain, vAction As Action(Of FormSetting))
        ' PerformClick on the menu does not return while the dialog is open. The action therefore
        ' runs from a timer tick inside the dialog's message loop, and any failure is carried out
        ' through xError.
        Dim xError As Exception = Nothing
        ' Checks every 100 ms until the dialog is shown.
        Dim xTimer As New Timer With {.Interval = 100}
        AddHandler xTimer.Tick,
            Sub()
                Dim xDialog As FormSetting = Application.OpenForms.OfType(Of FormSetting)().FirstOrDefault()
                ' Ticks before the dialog exists or becomes visible do nothing.
                If xDialog Is Nothing OrElse Not xDialog.Visible Then Exit Sub
                ' Stopping before the action makes it run once only, even if it pumps messages
                ' itself.
                xTimer.Stop()
                Try
                    vAction(xDialog)
                Catch ex As Exception
                    xError = ex
                    ' Cancelling ends the modal loop, so the test does not hang with the dialog
                    ' open.
                    If xDialog.Visible Then xDialog.btnCancel.PerformClick()
                End Try
            End Sub
        xTimer.Start()
        ' Opens the dialog as the menu does. Control comes back only after 保存 or キャンセル closes it.
        vMain.mnuToolSetting.PerformClick()
        xTimer.Dispose()
        ' The failure is rethrown only after the dialog has closed, wrapped so the report shows it
        ' came from inside the dialog.
        If xError IsNot Nothing Then Throw New Exception("in the settings dialog", xError)
    End Sub

    ''' <summary>
    ''' Starts a main window; the databases are connected again if an earlier test closed the
    ''' last window, which disconnects them.
    ''' </summary>
    Private Shared Function StartWindow() As FormMarkupMain
        ' A connection left closed by an earlier test is dropped, so StartMainWindow connects
        ' afresh.
        If gSqlWork IsNot Nothing AndAlso gSqlWork.Connect.State <> ConnectionState.Open Then
            gSqlLib = Nothing
            gSqlWork = Nothing
        End If
        Dim xMain As FormMarkupMain = StartMainWindow()
        ' Each test sees only the messages raised after its window started.
        Messages.Clear()
        Return xMain
    End Function

    Private Shared Function CallPrivate(vObject As Object, vName As String, ParamArray vArgs() As Object) As Object
        ' Finds only non-public instance methods by name. An overloaded name makes GetMethod throw
        ' AmbiguousMatchException, and an exception inside the call arrives wrapped in
        ' TargetInvocationException.
        Return vObject.GetType().GetMethod(vName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(vObject, vArgs)
    End Function

    Private Shared Function GetPrivate(vObject As Object, vName As String) As Object
        ' A WithEvents field is kept under its name with a leading underscore.
        Dim xField As FieldInfo = vObject.GetType().GetField(vName, BindingFlags.NonPublic Or BindingFlags.Instance)
        ' If neither name exists, GetValue below fails with a NullReferenceException.
        If xField Is Nothing Then xField = vObject.GetType().GetField("_" & vName, BindingFlags.NonPublic Or BindingFlags.Instance)
        Return xField.GetValue(vObject)
    End Function

    ''' <summary>
    ''' Selects the node at the path of node texts below 共通設定, e.g. "マークアップ設定/タイプ別設定".
    ''' </summary>
    Private Shared Function SelectNode(vDialog As FormSetting, vTextPath As String) As TreeNode
        ' The root node is the starting point. An empty path selects the root itself.
        Dim xNode As TreeNode = vDialog.TreeView1.Nodes(0)
        If vTextPath <> "" Then
            For Each xText As String In vTextPath.Split("/"c)
                ' First throws InvalidOperationException when no child has that text, so a wrong
                ' path fails at once.
                xNode = xNode.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = xText)
            Next
        End If
        vDialog.TreeView1.SelectedNode = xNode
        ' Lets the dialog switch its panel for the new selection before the test reads or sets
        ' controls.
        Application.DoEvents()
        Return xNode
    End Function

    ''' <summary>
    ''' Right-clicks the node as TreeView1_MouseClick does and clicks the menu item whose Tag is
    ''' vTag (sub-menus included). Returns False when the menu has no such item.
    ''' </summary>
    Private Shared Function ClickContextMenu(vDialog As FormSetting, vNode As TreeNode, vTag As String) As Boolean
        vDialog.TreeView1.SelectedNode = vNode
        ' The node's Tag decides which menu builder runs: one for the setting list, one for a
        ' single setting, and a general one for all other nodes.
        Select Case CStr(vNode.Tag)
            Case "SettingTypeListType" : CallPrivate(vDialog, "CreateContextMenuSettingTypeList", vNode)
            Case "SettingTypeType", "CssSettingTypeType" : CallPrivate(vDialog, "CreateContextMenuSettingType", vNode)
            Case Else : CallPrivate(vDialog, "CreateContextMenuSetting", vNode)
        End Select
        ' The builder leaves the menu it made in mContextMenu.
        Dim xMenu As BaseContextMenuClass = GetPrivate(vDialog, "mContextMenu")
        Dim xItem As ToolStripMenuItem = Item(xMenu.ContextMenuStrip.Items, vTag)
        ' A missing item is reported as False rather than thrown, so tests can assert that a
        ' command is not offered.
        If xItem Is Nothing Then Return False
        xItem.PerformClick()
        Application.DoEvents()
        Return True
    End Function

    Private Shared Function Texts(vNodes As TreeNodeCollection) As String
        ' Joins captions with commas, for example "標準,タイプ別設定1".
        Return String.Join(",", vNodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
    End Function

    Private Shared Function ReadSettings() As DataClass
        Dim xData As New DataClass
        ' A new DataClass is read from disk with root "config", so the checks see what was saved,
        ' not gConfig.
        Call New DataSaveLoadClass().LoadXml(xData, gIniFileName, "config")
        Return xData
    End Function

    ''' <summary>
    ''' Puts the settings file and gConfig back to vText, leaves no message behind and
    ''' connects the databases again if the last window closed them.
    ''' </summary>
    Private Shared Sub RestoreSettings(vText As String)
        ' Puts the shared settings file back for the next test.
        File.WriteAllText(gIniFileName, vText)
        Messages.Clear()
        ' Cleared before reloading, so keys this test added do not survive in gConfig.
        gConfig.Clear()
        Call New DataSaveLoadClass().LoadXml(gConfig, gIniFileName, "config")
        ' Closing a test's last window closes the connection, so it is rebuilt here.
        If gSqlWork.Connect.State <> ConnectionState.Open Then
            gSqlLib = Nothing
            gSqlWork = Nothing
            ConnectDB()
        End If
    End Sub

    ''' <summary>
    ''' The markup profile thread whose node text is vText, or Nothing.
    ''' </summary>
    Private Shared Function Profile(vData As DataClass, vText As String) As DataClass
        ' Scans the markup profiles for the first one whose Text equals vText.
        With vData.ThreadOfPath("\Home\Markup\SettingTypeList")
            For Each xKey As String In .Key
                ' Non-thread values under the list are skipped.
                If .DataType(xKey) = DataClass.eDataType.Thread AndAlso .Thread(xKey).DataValue("Text") = vText Then Return .Thread(xKey)
            Next
        End With
        Return Nothing
    End Function

    <Fact>
    Public Sub SettingsTreeMenuAddsRenamesCopiesMovesAndDeletesSettings()
        Dim xMain As FormMarkupMain = StartWindow()
        Dim xBefore As String = File.ReadAllText(gIniFileName)
        Try
            InSettingDialog(xMain,
                Sub(d)
                    Dim xList As TreeNode = SelectNode(d, "マークアップ設定/タイプ別設定")
                    ' Insert adds "タイプ別設定1" after 標準, with its three parts.
                    Assert.True(ClickContextMenu(d, xList, "Insert"))
                    Dim xNew As TreeNode = xList.Nodes(1)
                    Assert.Equal("標準,タイプ別設定1", Texts(xList.Nodes))
                    Assert.Equal("ツリー設定1,単語設定1,入出力設定1", Texts(xNew.Nodes))
                    ' The selection moves to the first part of the new setting.
                    Assert.Same(xNew.Nodes(0), d.TreeView1.SelectedNode)
                    ' 名前を変更: the label edit ends with the new text.
                    Assert.True(ClickContextMenu(d, xNew, "RenameWriteSetting"))
                    ' Calls the label-edit handler directly with "xhtml", as the end of the edit
                    ' would.
                    CallPrivate(d, "TreeView1_AfterLabelEdit", d.TreeView1, New NodeLabelEditEventArgs(xNew, "xhtml"))
                    Assert.Equal("xhtml", xNew.Text)
                    ' Copy adds "xhtml1" directly after the original.
                    Assert.True(ClickContextMenu(d, xNew, "Copy"))
                    Assert.Equal("標準,xhtml,xhtml1", Texts(xList.Nodes))
                    ' Up on xhtml gives xhtml, 標準, xhtml1. Down on 標準 then gives xhtml, xhtml1,
                    ' 標準.
                    Assert.True(ClickContextMenu(d, xNew, "Up"))
                    Assert.True(ClickContextMenu(d, xList.Nodes(1), "Down"))
                    Assert.Equal("xhtml,xhtml1,標準", Texts(xList.Nodes))
                    ' 標準's 入出力設定, as edited, replaces xhtml's own one.
                    SelectNode(d, "マークアップ設定/タイプ別設定/標準/入出力設定")
                    d.txtIndentLength.Text = "3"
                    ' Nodes(2).Nodes(2) is 標準's third part, its 入出力設定. The indent set to 3 on its
                    ' page is copied to xhtml.
                    Assert.True(ClickContextMenu(d, xList.Nodes(2).Nodes(2), "CopySetting-xhtml"))
                    ' The copy replaces xhtml's part, so xhtml still has three parts.
                    Assert.Equal(3, xList.Nodes(0).Nodes.Count)
                    ' 標準 offers no 削除; xhtml1 goes.
                    Assert.False(ClickContextMenu(d, xList.Nodes(2), "Delete"))
                    ' Nodes(1) is xhtml1 by now.
                    Assert.True(ClickContextMenu(d, xList.Nodes(1), "Delete"))
                    Assert.Equal("xhtml,標準", Texts(xList.Nodes))
                    d.btnOk.PerformClick()
                End Sub)
            Assert.Empty(Messages)
            ' Reads the file written by 保存.
            Dim xSaved As DataClass = ReadSettings()
            Assert.Null(Profile(xSaved, "xhtml1"))
            With Profile(xSaved, "xhtml")
                ' The saved profile keeps its setting Tag.
                Assert.Equal("SettingTypeType", .DataValue("Tag"))
                Assert.Equal("3", .ThreadOfPath("\WriteSetting\WriteSettingType\txtIndentLength").DataValue("Text"))
                ' Its parts are read back in the tree's order.
                Assert.Equal("TreeSetting,Word,WriteSetting", String.Join(",", .Key.Cast(Of String)().Where(Function(k) .DataType(k) = DataClass.eDataType.Thread AndAlso .Thread(k).DataValue("ThreadType") = "Node")))
            End With
            ' The main window's type-specific setting box lists the new setting.
            Assert.Equal({"xhtml", "標準"}, xMain.ToolStripWriteSetting.Items.Cast(Of String)().ToArray())
        Finally
            xMain.Close()
            RestoreSettings(xBefore)
        End Try
    End Sub

    <Fact>
    Public Sub WriteSettingsChangeHowAFileIsSaved()
        Dim xMain As FormMarkupMain = StartWindow()
        Dim xBefore As String = File.ReadAllText(gIniFileName)
        Dim xFolder As String = Path.Combine(Path.GetTempPath(), "mt-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(xFolder)
        Dim xFile As String = Path.Combine(xFolder, "page.html")
        File.WriteAllText(xFile, "<html><body><div class=""a""><p>Hello <span>x</span></p></div></body></html>")
        Dim xRows As String = Nothing
        Try
            InSettingDialog(xMain,
                Sub(d)
                    SelectNode(d, "")
                    ' Backup and the first-save check are turned off, so Save below neither makes
                    ' a backup nor asks anything.
                    d.chkBackup.Checked = False
                    d.chkFirstSaveCheck.Checked = False
                    d.chkHighLevelSetting.Checked = True
                    SelectNode(d, "マークアップ設定/タイプ別設定/標準/入出力設定")
                    ' Upper-case tags and a four-space indent, both checked in the saved file.
                    d.rdoTagUpperCase.Checked = True
                    d.txtIndentLength.Text = "4"
                    d.tabWriteSetting.SelectedIndex = 2
                    ' span is added to the tags kept on one line, which keeps "<SPAN>x</SPAN>"
                    ' whole.
                    d.txtNotBreakTag.Text = "span"
                    d.btnAddNotBreak.PerformClick()
                    ' Rows selected together move up together; rows already at the top stay.
                    d.tabWriteSetting.SelectedIndex = 3
                    ' Adds r1, r2 and r3 in that order.
                    For Each xTarget As String In {"r1", "r2", "r3"}
                        d.txtReadReplaceTarget.Text = xTarget
                        d.btnReadReplaceAdd.PerformClick()
                    Next
                    d.livReadReplace.SelectedItems.Clear()
                    ' Rows 1 and 2 hold r2 and r3.
                    d.livReadReplace.Items(1).Selected = True
                    d.livReadReplace.Items(2).Selected = True
                    ' The first Up gives r2, r3, r1. The second moves nothing, because r2 is
                    ' already at the top.
                    d.btnReadReplaceUp.PerformClick()
                    d.btnReadReplaceUp.PerformClick()
                    ' The rows are read here, while the dialog is still open.
                    xRows = String.Join("|", d.livReadReplace.Items.Cast(Of ListViewItem).Select(Function(x) x.Text))
                    d.btnOk.PerformClick()
                End Sub)
            ' OpenFile is private, so it is called by reflection.
            CallPrivate(xMain, "OpenFile", xFile)
            Assert.True(xMain.App.Save())
            Assert.Empty(Messages)
            ' Four spaces for each level and upper-case tag and attribute names, while the value
            ' "a" stays as it was. "Hello" has its own line and the span stays on one line.
            Assert.Equal("<HTML>|    <BODY>|        <DIV CLASS=""a"">|            <P>|                Hello|                <SPAN>x</SPAN>|            </P>|        </DIV>|    </BODY>|</HTML>",
                         String.Join("|", File.ReadAllLines(xFile)))
            ' With backup off, no backup folder is made.
            Assert.False(Directory.Exists(Path.Combine(xFolder, "backup_markuptree")))
            Assert.Equal("r2|r3|r1", xRows)
        Finally
            xMain.Close()
            RestoreSettings(xBefore)
        End Try
    End Sub

    <Fact>
    Public Sub ColourAndFontChangesReachTheMainWindows()
        Dim xMain As FormMarkupMain = StartWindow()
        Dim xBefore As String = File.ReadAllText(gIniFileName)
        Dim xFile As String = Path.Combine(Path.GetTempPath(), "mt-" & Guid.NewGuid().ToString("N") & ".html")
        File.WriteAllText(xFile, "<html><body></body></html>")
        Dim xFont As String = Nothing
        Dim xOther As FormMarkupMain = Nothing
        Try
            InSettingDialog(xMain,
                Sub(d)
                    SelectNode(d, "")
                    d.tabCommonSetting.SelectedIndex = 1
                    ' The second tab of the common settings holds the font list.
                    d.livFont.Items("メイン画面のツリー").Selected = True
                    ' Another installed font that GDI+ does not replace (symbol fonts it does).
                    xFont = d.lstFontName.Items.Cast(Of String)().First(Function(f) f <> d.livFont.Items("メイン画面のツリー").SubItems("TargetFontName").Text AndAlso New Font(f, 12).Name = f)
                    d.lstFontName.SelectedItem = xFont
                    d.cboFontSize.SelectedItem = "12"
                    ' What ColorSelect writes for a colour picked in the colour dialog.
                    SelectNode(d, "マークアップ設定/タイプ別設定/標準")
                    ' Writes the hex text straight into the item's colour cell.
                    d.livColorList.Items("ツリーの要素ノード").SubItems("TargetColor").Text = "FF0000"
                    d.btnOk.PerformClick()
                End Sub)
            CallPrivate(xMain, "OpenFile", xFile)
            ' Nodes(0) is the top node, and html is its first child.
            Dim xHtml As TreeNode = xMain.TreeView1.Nodes(0).Nodes(0)
            Assert.Equal("html", xHtml.Text.Trim())
            ' Element nodes take the new red, while the top node stays black.
            Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), xHtml.ForeColor.ToArgb())
            Assert.Equal(Color.Black.ToArgb(), xMain.TreeView1.Nodes(0).ForeColor.ToArgb())
            ' Fonts apply to windows opened afterwards.
            xOther = StartMainWindow()
            ' The window started after 保存 uses the chosen font and size.
            Assert.Equal(xFont, xOther.TreeView1.Font.Name)
            Assert.Equal(12.0F, xOther.TreeView1.Font.Size)
            Assert.Empty(Messages)
        Finally
            If xOther IsNot Nothing Then xOther.Close()
            xMain.Close()
            RestoreSettings(xBefore)
        End Try
    End Sub

    <Fact>
    Public Sub PanelChecksRefuseBadValuesAndCancelKeepsOnlyTheLayout()
        Dim xMain As FormMarkupMain = StartWindow()
        Dim xBefore As String = File.ReadAllText(gIniFileName)
        Try
            InSettingDialog(xMain,
                Sub(d)
                    Dim xTree As TreeNode = SelectNode(d, "マークアップ設定/タイプ別設定/標準/ツリー設定")
                    ' A length of 0 is refused when leaving the page.
                    d.txtTreeDispLength.Text = "0"
                    SelectNode(d, "")
                    ' The selection stays on the page with the bad value.
                    Assert.Same(xTree, d.TreeView1.SelectedNode)
                    d.txtTreeDispLength.Text = "20"
                    SelectNode(d, "マークアップ設定/タイプ別設定/標準/入出力設定")
                    d.txtIndentLength.Text = "x"
                    ' "x" is not a number, so 保存 is refused and the dialog stays open.
                    d.btnOk.PerformClick()
                    Assert.True(d.Visible)
                    ' The width is changed before cancelling. The layout is stored even when
                    ' values are not.
                    d.Width = 700
                    d.btnCancel.PerformClick()
                End Sub)
            ' One message for each refused check, in the order they were raised.
            Assert.Equal({"表示文字数には1以上の数字を入力してください。", "個数には数字を入力してください。"}, Messages.ToArray())
            Dim xSaved As DataClass = ReadSettings()
            ' The cancelled length is not saved, and the value stays "50".
            Assert.Equal("50", xSaved.ThreadOfPath("\Home\Markup\SettingTypeList\SettingType\TreeSetting\TreeSettingType\txtTreeDispLength").DataValue("Text"))
            Assert.Equal("700", xSaved.ThreadOfPath("\FormSetting\FormSetting").DataValue("Width"))
            InSettingDialog(xMain,
                Sub(d)
                    ' On reopening, the dialog gets back the width kept at cancel.
                    Assert.Equal(700, d.Width)
                    d.btnCancel.PerformClick()
                End Sub)
        Finally
            xMain.Close()
            RestoreSettings(xBefore)
        End Try
    End Sub

    <Fact>
    Public Sub SettingInUseIsNotDeleted()
        Dim xMain As FormMarkupMain = StartWindow()
        Dim xBefore As String = File.ReadAllText(gIniFileName)
        Try
            InSettingDialog(xMain,
                Sub(d)
                    Dim xList As TreeNode = SelectNode(d, "マークアップ設定/タイプ別設定")
                    ' Adds "タイプ別設定1" and then makes it the startup choice.
                    d.btnAddSetting.PerformClick()
                    SelectNode(d, "マークアップ設定/タイプ別設定")
                    d.cboSettingTypeStartup.SelectedValue = "タイプ別設定1"
                    ' The menu item is there, but deleting a setting used at startup is refused
                    ' and the list is unchanged.
                    Assert.True(ClickContextMenu(d, xList.Nodes(1), "Delete"))
                    Assert.Equal("標準,タイプ別設定1", Texts(xList.Nodes))
                    d.btnOk.PerformClick()
                End Sub)
            ' A single message, with a line break between its two sentences.
            Assert.Equal({"起動時に選択する設定に使用されています。" & Environment.NewLine & "削除してからタイプ別設定を削除してください。"}, Messages.ToArray())
            ' A new window starts with the setting chosen for the start.
            Dim xOther As FormMarkupMain = StartMainWindow()
            Assert.Equal("タイプ別設定1", xOther.ToolStripWriteSetting.Text)
            xOther.Close()
            ' A setting chosen only in a window is deleted; the window is left with none and still saves.
            Dim xFile As String = Path.Combine(Path.GetTempPath(), "mt-" & Guid.NewGuid().ToString("N") & ".html")
            File.WriteAllText(xFile, "<p>x</p>")
            ' The opened file is what Save writes at the end of the test.
            CallPrivate(xMain, "OpenFile", xFile)
            InSettingDialog(xMain,
                Sub(d)
                    SelectNode(d, "")
                    ' With the first-save check off, Save does not ask before writing.
                    d.chkFirstSaveCheck.Checked = False
                    SelectNode(d, "マークアップ設定/タイプ別設定")
                    d.cboSettingTypeStartup.SelectedValue = "標準"
                    d.btnOk.PerformClick()
                End Sub)
            ' Choosing the setting in this window only does not protect it from being deleted.
            xMain.ToolStripWriteSetting.Text = "タイプ別設定1"
            InSettingDialog(xMain,
                Sub(d)
                    Assert.True(ClickContextMenu(d, SelectNode(d, "マークアップ設定/タイプ別設定").Nodes(1), "Delete"))
                    d.btnOk.PerformClick()
                End Sub)
            ' The deleted setting leaves the window's box empty.
            Assert.Equal("", xMain.ToolStripWriteSetting.Text)
            Messages.Clear()
            ' Saving with no setting chosen still succeeds. Any messages it raised become the
            ' failure text.
            Assert.True(xMain.App.Save(), String.Join("|", Messages))
        Finally
            xMain.Close()
            RestoreSettings(xBefore)
        End Try
    End Sub

    <Fact>
    Public Sub NewSettingsSavedAtOnceServeMarkupAndCssFiles()
        Dim xMain As FormMarkupMain = StartWindow()
        Dim xBefore As String = File.ReadAllText(gIniFileName)
        Dim xFolder As String = Path.Combine(Path.GetTempPath(), "mt-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(xFolder)
        File.WriteAllText(Path.Combine(xFolder, "page.html"), "<html><body><p>x</p></body></html>")
        File.WriteAllText(Path.Combine(xFolder, "sheet.css"), "a { color:red; }")
        Try
            ' Each new setting's pages are left unopened.
            InSettingDialog(xMain,
                Sub(d)
                    SelectNode(d, "")
                    d.chkFirstSaveCheck.Checked = False
                    SelectNode(d, "マークアップ設定/タイプ別設定")
                    ' Adds "タイプ別設定1" to the markup list and then to the CSS list, so both lists
                    ' hold a setting with that name.
                    d.btnAddSetting.PerformClick()
                    SelectNode(d, "CSS設定/タイプ別設定")
                    ' No page of either new setting is visited before 保存.
                    d.btnAddSetting.PerformClick()
                    d.btnOk.PerformClick()
                End Sub)
            ' The word page, which typing in the tag box reads, is stored too.
            Assert.Equal("False", Profile(ReadSettings(), "タイプ別設定1").ThreadOfPath("\Word\WordType\chkTagOfWord").DataValue("Checked"))
            ' Each file opens in a window of its own, and the window is closed before the next
            ' file.
            For Each xName As String In {"page.html", "sheet.css"}
                Dim xForm As FormMarkupMain = StartWindow()
                CallPrivate(xForm, "OpenFile", Path.Combine(xFolder, xName))
                ' The same name selects the markup setting for page.html and the CSS setting for
                ' sheet.css.
                xForm.ToolStripWriteSetting.Text = "タイプ別設定1"
                Assert.True(xForm.App.Save(), String.Join("|", Messages))
                xForm.Close()
                Assert.Empty(Messages)
            Next
        Finally
            xMain.Close()
            RestoreSettings(xBefore)
        End Try
    End Sub

End Class
