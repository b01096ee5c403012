Imports System.IO
Imports System.Reflection

''' <summary>
''' The library window (ツール › ライブラリ) on MarkupTreeLib.db: register, search, update, delete,
''' import, export, remove unused tags, and its options kept in MarkupTree.xml.
''' </summary>
Public Class LibraryWindowTests

    <Fact>
    Public Sub RegisterFindsByWordAndByTag()
        Dim xMain As FormMarkupMain = StartMainWindow()
        Dim xLib As FormLibrary = OpenLibrary(xMain)
        Try
            ' Tags can be typed in any order; the listing shows them sorted, so "html div" is
            ' listed as "div html".
            Register(xLib, "i8fbox", "html div", "<div class=""box""></div>")
            Register(xLib, "i8flist", "ul html", "<ul></ul>")
            Assert.Empty(Messages)
            ' Both options are set directly, because their state is kept in the configuration
            ' between runs.
            xLib.mnuPerfectMatch.Checked = True
            xLib.mnuFullTextSearch.Checked = False

            ' The shared prefix "i8f" matches both registered names.
            xLib.txtSearch.Text = "i8f"
            Assert.Equal({"i8fbox|div html", "i8flist|html ul"}, Listed(xLib))
            ' A "#" word restricts the list to rows that carry that tag.
            xLib.txtSearch.Text = "i8f #ul"
            Assert.Equal({"i8flist|html ul"}, Listed(xLib))
            ' Tags are matched whole unless タグを完全一致で検索する is turned off.
            xLib.txtSearch.Text = "i8f #d"
            Assert.Empty(Listed(xLib))
            ' PerformClick toggles whole-tag matching off, so the partial tag "#di" now matches
            ' "div".
            xLib.mnuPerfectMatch.PerformClick()
            xLib.txtSearch.Text = "i8f #di"
            Assert.Equal({"i8fbox|div html"}, Listed(xLib))
            ' Data is searched only with 全文検索を行う.
            xLib.txtSearch.Text = "class=""bo"
            ' With full-text search off, text inside the data is not searched.
            Assert.Empty(Listed(xLib))
            xLib.mnuFullTextSearch.PerformClick()
            xLib.txtSearch.Text = "class=""box"
            Assert.Equal({"i8fbox|div html"}, Listed(xLib))
            ' A backslash in the search text is matched as itself.
            Register(xLib, "i8fesc", "js", "alert(""a\nb"");")
            ' In VB "\n" is a literal backslash and n, the same two characters stored in the data.
            xLib.txtSearch.Text = "a\nb"
            Assert.Equal({"i8fesc|js"}, Listed(xLib))
            ' Registration also wrote "ul" to the Tag table as a row of its own.
            Assert.Equal(1, gSqlLib.GetRecordCount("select count(*) from Tag where TagName = 'ul'"))
        Finally
            CloseAll(xMain, xLib)
        End Try
    End Sub

    <Fact>
    Public Sub RegisterRefusesDuplicateAndMoreThanFiveTags()
        Dim xMain As FormMarkupMain = StartMainWindow()
        Dim xLib As FormLibrary = OpenLibrary(xMain)
        Try
            ' The same name with its tags reversed is refused as a duplicate, and six tags are
            ' refused; Messages must hold exactly these two texts, in this order.
            Register(xLib, "i8dup", "b a", "1")
            Register(xLib, "i8dup", "a b", "2")
            Register(xLib, "i8six", "a b c d e f", "3")
            Assert.Equal({"i8dupは既に登録されています。", "タグは最大5つまで指定可能です。"}, Messages)
            ' Only the first "i8dup" row is stored and no "i8six" row exists.
            Assert.Equal(1, gSqlLib.GetRecordCount("select count(*) from Library where Name like 'i8dup'"))
            Assert.Equal(0, gSqlLib.GetRecordCount("select count(*) from Library where Name like 'i8six'"))
        Finally
            CloseAll(xMain, xLib)
        End Try
    End Sub

    <Fact>
    Public Sub SelectAndUpdateReplacesTheRow()
        Dim xMain As FormMarkupMain = StartMainWindow()
        Dim xLib As FormLibrary = OpenLibrary(xMain)
        Try
            Register(xLib, "i8upd", "p html", "<p>old</p>")
            ' The list is cleared and searched again so that selecting item 0 loads the row into
            ' the edit boxes.
            xLib.btnClear.PerformClick()
            xLib.txtSearch.Text = "i8upd"
            xLib.livResult.Items(0).Selected = True
            ' Tags are loaded back sorted, "html p", not in the order they were typed.
            Assert.Equal({"i8upd", "html p", "<p>old</p>"}, {xLib.txtName.Text, xLib.txtTag.Text, xLib.txtData.Text})

            xLib.txtData.Text = "<p>new</p>"
            xLib.btnUpdate.PerformClick()
            Assert.Empty(Messages)
            ' The update keeps the name and stores the sorted tags html and p in Tag1 and Tag2,
            ' together with the new data.
            Assert.Equal(1, gSqlLib.GetRecordCount("select count(*) from Library where Name = 'i8upd' and Tag1 = 'html' and Tag2 = 'p' and TextData = '<p>new</p>'"))
            ' The row is replaced, not added a second time.
            Assert.Equal(1, gSqlLib.GetRecordCount("select count(*) from Library where Name = 'i8upd'"))
        Finally
            CloseAll(xMain, xLib)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteThenRemoveUnusedTags()
        Dim xMain As FormMarkupMain = StartMainWindow()
        Dim xLib As FormLibrary = OpenLibrary(xMain)
        Try
            ' The tag "i8tagonly" is used by no other row, so deleting this row leaves it unused.
            Register(xLib, "i8del", "i8tagonly html", "x")
            xLib.txtSearch.Text = "i8del"
            xLib.livResult.Items(0).Selected = True
            ' Delete asks for confirmation, which AnswerYes answers with Yes.
            AnswerYes(Sub() xLib.btnDelete.PerformClick())
            Assert.Empty(Listed(xLib))
            Assert.Equal(0, gSqlLib.GetRecordCount("select count(*) from Library where Name = 'i8del'"))

            ' Deleting the row leaves its tag in the Tag table; only the unused-tag command
            ' removes it.
            Assert.Equal(1, gSqlLib.GetRecordCount("select count(*) from Tag where TagName = 'i8tagonly'"))
            AnswerYes(Sub() xLib.mnuTagListOptimise.PerformClick())
            Assert.Equal({"未使用タグを削除しました。"}, Messages)
            Assert.Equal(0, gSqlLib.GetRecordCount("select count(*) from Tag where TagName = 'i8tagonly'"))
        Finally
            CloseAll(xMain, xLib)
        End Try
    End Sub

    <Fact>
    Public Sub ImportReportsTheBadRowsAndRemovesAnEmptyReport()
        Dim xFolder As String = NewFolder()
        Dim xCsv As String = Path.Combine(xFolder, "lib.csv")
        ' The CSV is written in code page 932. The first record has name, five tag fields and data
        ' with a quoted newline, 7 fields in all; the second has only 3 fields and is the one
        ' expected to fail.
        File.WriteAllText(xCsv, """i8imp"",""html"",""table"","""","""","""",""<table>" & vbLf & "</table>""" & vbLf _
                          & """i8bad"",""html"",""<b>x</b>""" & vbLf, Text.Encoding.GetEncoding(932))
        Dim xMain As FormMarkupMain = StartMainWindow()
        Dim xLib As FormLibrary = OpenLibrary(xMain)
        Try
            AnswerFileDialog(xCsv, Sub() xLib.mnuImport.PerformClick())
            Assert.Equal(1, gSqlLib.GetRecordCount("select count(*) from Library where Name = 'i8imp' and Tag1 = 'html' and Tag2 = 'table' and TextData = '<table>" & vbLf & "</table>'"))
            ' The report is written next to the CSV, named after it with "_report.txt", and names
            ' the bad record as the 2nd.
            Dim xReport As String = Path.Combine(xFolder, "lib_report.txt")
            Assert.Contains("(2件目 Data = i8bad,html,<b>x</b>)", File.ReadAllText(xReport, Text.Encoding.GetEncoding(932)))
            Assert.Contains("1件のデータがインポートできませんでした。", Messages.Single())

            Dim xGood As String = Path.Combine(xFolder, "good.csv")
            File.WriteAllText(xGood, """i8imp2"",""css"","""","""","""","""",""a{}""" & vbLf)
            AnswerFileDialog(xGood, Sub() xLib.mnuImport.PerformClick())
            ' An import with no bad rows leaves no report file behind.
            Assert.False(File.Exists(Path.Combine(xFolder, "good_report.txt")))
            Assert.Equal(1, gSqlLib.GetRecordCount("select count(*) from Library where Name = 'i8imp2'"))
        Finally
            CloseAll(xMain, xLib)
        End Try
    End Sub

    <Fact>
    Public Sub ExportWritesEveryRowQuoted()
        Dim xOut As String = Path.Combine(NewFolder(), "out.csv")
        Dim xMain As FormMarkupMain = StartMainWindow()
        Dim xLib As FormLibrary = OpenLibrary(xMain)
        Try
            Register(xLib, "i8exp", "html", "say ""hi""")
            AnswerFileDialog(xOut, Sub() xLib.mnuExport.PerformClick())
            Dim xText As String = File.ReadAllText(xOut, Text.Encoding.GetEncoding(932))
            ' Every field is quoted, empty tag fields included, and quotes inside the data are
            ' doubled.
            Assert.Contains("""i8exp"",""html"","""","""","""","""",""say """"hi""""""", xText)
            ' Only the end of the message is checked, because the count depends on the other rows
            ' in the library.
            Assert.Contains("件のデータのエクスポートが完了しました。", Messages.Single())
        Finally
            CloseAll(xMain, xLib)
        End Try
    End Sub

    <Fact>
    Public Sub OptionsAreKeptWhenTheWindowIsReopened()
        Dim xMain As FormMarkupMain = StartMainWindow()
        Dim xLib As FormLibrary = OpenLibrary(xMain)
        Try
            ' The option is flipped from whatever it was, so the reopened window can only show the
            ' new state if it was stored.
            Dim xFullText As Boolean = xLib.mnuFullTextSearch.Checked
            xLib.mnuFullTextSearch.PerformClick()
            xLib.mnuExit.PerformClick()
            Application.DoEvents()
            Assert.Empty(Messages)
            ' Exiting the window clears the global reference to it.
            Assert.Null(gFormLibrary)

            xLib = OpenLibrary(xMain)
            Assert.Equal(Not xFullText, xLib.mnuFullTextSearch.Checked)
            ' The option is stored as the text CStr gives, "True" or "False".
            Assert.Equal(CStr(Not xFullText), gConfig.Thread("mnuFullTextSearch").DataValue("Checked"))
        Finally
            CloseAll(xMain, xLib)
        End Try
    End Sub

    '-----------------------------------------------------------------------

    Private Function OpenLibrary(xMain As FormMarkupMain) As FormLibrary
        ' Messages are cleared, so each test sees only the messages its own actions raised.
        Messages.Clear()
        xMain.mnuToolLibrary.PerformClick()
        ' DoEvents lets the window open; it is then reached through the global gFormLibrary.
        Application.DoEvents()
        Return gFormLibrary
    End Function

    Private Sub CloseAll(xMain As FormMarkupMain, xLib As FormLibrary)
        ' Close is skipped for a window that is already disposed, for example one left by mnuExit.
        If Not xLib.IsDisposed Then xLib.Close()
        xMain.Close()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Refusals do not throw; they show up in Messages.
    ''' </summary>
    Private Sub Register(xLib As FormLibrary, xName As String, xTag As String, xData As String)
        xLib.txtName.Text = xName
        xLib.txtTag.Text = xTag
        xLib.txtData.Text = xData
        xLib.btnInsert.PerformClick()
    End Sub

    ''' <summary>Names and tag lists of the list, "name|tags".</summary>
    Private Function Listed(xLib As FormLibrary) As String()
        ' The tag column is read by its key "Tag" and trimmed, so "i8fbox" with tags div and html
        ' becomes "i8fbox|div html".
        Return xLib.livResult.Items.Cast(Of ListViewItem)().Select(Function(x) x.Text & "|" & x.SubItems("Tag").Text.Trim()).ToArray()
    End Function

    Private Function NewFolder() As String
        Dim xFolder As String = Path.Combine(Path.GetTempPath(), "mt-i8-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(xFolder)
        Return xFolder
    End Function

    ''' <summary>
    ''' Runs xAction and answers its first Yes/No question with Yes; the harness answers the rest.
    ''' </summary>
    Private Sub AnswerYes(xAction As Action)
        ' The harness keeps a private shared timer that also answers dialogs; it is read by
        ' reflection and stopped, so the harness does not answer this question first.
        Dim xHarness As Timer = CType(GetType(AppHarness).GetField("mTimer", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), Timer)
        Dim xMine As New Timer With {.Interval = 50}
        AddHandler xMine.Tick,
            Sub()
                For Each xForm As Form In Application.OpenForms
                    ' The Yes button is found by its DialogResult or by its text with the "&"
                    ' mnemonic removed.
                    Dim xYes As Button = AllControls(xForm).OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.Yes OrElse b.Text.Replace("&", "") = "Yes")
                    If xYes IsNot Nothing Then
                        xMine.Stop()
                        xYes.PerformClick()
                        ' The harness restarts right after the click, so it can answer any later
                        ' dialogs the action opens.
                        xHarness.Start()
                        Exit For
                    End If
                Next
            End Sub
        xHarness.Stop()
        xMine.Start()
        Try
            xAction()
        Finally
            ' Disposing the timer keeps it from ticking after the action returns when no question
            ' was asked.
            xMine.Dispose()
            xHarness.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Runs xAction and answers its open or save file dialog with xPath.
    ''' </summary>
    Private Sub AnswerFileDialog(xPath As String, xAction As Action)
        Dim xMine As New Timer With {.Interval = 50}
        AddHandler xMine.Tick,
            Sub()
                For Each xForm As Form In Application.OpenForms
                    Dim xControls As List(Of Control) = AllControls(xForm)
                    ' A file dialog is recognised by an Open or Save button together with an
                    ' editable combo box; the last such combo box takes the path.
                    Dim xButton As Button = xControls.OfType(Of Button)().FirstOrDefault(Function(b) {"Open", "Save"}.Contains(b.Text.Replace("&", "")))
                    Dim xName As ComboBox = xControls.OfType(Of ComboBox)().LastOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                    If xButton IsNot Nothing AndAlso xName IsNot Nothing Then
                        xMine.Stop()
                        xName.Text = xPath
                        xButton.PerformClick()
                        Exit For
                    End If
                Next
            End Sub
        xMine.Start()
        Try
            xAction()
        Finally
            xMine.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Nested controls are collected depth first, each parent before its children, so buttons
    ''' inside panels are found too.
    ''' </summary>
    Private Function AllControls(xParent As Control) As List(Of Control)
        Dim xList As New List(Of Control)
        For Each xControl As Control In xParent.Controls
            xList.Add(xControl)
            xList.AddRange(AllControls(xControl))
        Next
        Return xList
    End Function

    <Fact>
    Public Sub ItemDraggedOntoTheTreeIsPastedThere()
        Dim xMain As FormMarkupMain = StartMainWindow()
        Dim xLib As FormLibrary = OpenLibrary(xMain)
        Try
            Register(xLib, "i8drag", "html", "<p>lib</p>")
            xLib.txtSearch.Text = "i8drag"
            Dim xTop As TreeNode = xMain.TreeView1.Nodes("Top")
            ' Posted once DoDragDrop's loop runs: the dragged data is dropped on the top node and the loop ends.
            Threading.ThreadPool.QueueUserWorkItem(
                Sub()
                    ' The pause lets DoDragDrop's loop start before the drop is posted to the
                    ' window.
                    Threading.Thread.Sleep(100)
                    xMain.BeginInvoke(
                        Sub()
                            ' The X11 drag state is a private shared field; its data field holds
                            ' the object DoDragDrop was given.
                            Dim xDnd As Object = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Dnd", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
                            Dim xAt As Point = xMain.TreeView1.PointToScreen(New Point(xTop.Bounds.X + 2, xTop.Bounds.Y + 2))
                            Dim xData As IDataObject = CType(xDnd.GetType().GetField("data", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(xDnd), IDataObject)
                            ' The drop lands 2 pixels inside the top node's bounds, with Copy as
                            ' the chosen effect.
                            GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(xMain.TreeView1, {New DragEventArgs(xData, 0, xAt.X, xAt.Y, DragDropEffects.All, DragDropEffects.Copy)})
                            ' Clearing tracking ends DoDragDrop's loop, so the OnItemDrag call
                            ' below can return.
                            xDnd.GetType().GetField("tracking", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(xDnd, False)
                        End Sub)
                End Sub)
            ' OnItemDrag starts the drag and blocks in DoDragDrop until the posted drop above
            ' clears tracking.
            GetType(ListView).GetMethod("OnItemDrag", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(xLib.livResult, {New ItemDragEventArgs(MouseButtons.Left, xLib.livResult.Items(0))})
            Assert.Empty(Messages)
            ' The pasted data becomes a "p" node under the top node, with its text "lib" as a
            ' child.
            Assert.Equal({"p", "lib"}, {xTop.Nodes(0).Text.Trim(), xTop.Nodes(0).Nodes(0).Text.Trim()})
        Finally
            Discard(xMain)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteAllDataEmptiesTheLibrary()
        Dim xMain As FormMarkupMain = StartMainWindow()
        Dim xLib As FormLibrary = OpenLibrary(xMain)
        ' The bundled words are kept for the other tests: the delete runs in a transaction that is rolled back.
        gSqlLib.BeginTransaction()
        Try
            Register(xLib, "i8all", "html", "x")
            ' An empty search lists every row, so the library is shown as not empty before the
            ' delete.
            xLib.txtSearch.Text = ""
            Assert.NotEmpty(Listed(xLib))
            AnswerYes(Sub() xLib.mnuAllDataDelete.PerformClick())
            Assert.Equal({"データの削除が完了しました。"}, Messages)
            Assert.Empty(Listed(xLib))
            ' Both the Library and the Tag tables end up empty; the rollback in Finally restores
            ' them.
            Assert.Equal(0, gSqlLib.GetRecordCount("select count(*) from Library"))
            Assert.Equal(0, gSqlLib.GetRecordCount("select count(*) from Tag"))
        Finally
            ' The rollback comes before closing, so the other tests find the bundled words again.
            gSqlLib.Rollback()
            CloseAll(xMain, xLib)
        End Try
    End Sub

    <Fact>
    Public Sub OptionWithoutMarkupTreeHidesTheBundledWords()
        Dim xMain As FormMarkupMain = StartMainWindow()
        Dim xLib As FormLibrary = OpenLibrary(xMain)
        Try
            Register(xLib, "i8mtdiv", "html", "x")
            ' With both options off, "di" lists the bundled "div" entry, whose tag column reads
            ' "MarkupTree Tag".
            xLib.mnuFullTextSearch.Checked = False
            xLib.mnuWithOutMarkupTree.Checked = False
            xLib.txtSearch.Text = "di"
            Assert.Contains("div|MarkupTree Tag", Listed(xLib))
            ' Toggling the option on hides the bundled entries, so "div" matches only the
            ' registered name "i8mtdiv".
            xLib.mnuWithOutMarkupTree.PerformClick()
            xLib.txtSearch.Text = "div"
            Assert.Equal({"i8mtdiv|html"}, Listed(xLib))
        Finally
            CloseAll(xMain, xLib)
        End Try
    End Sub

End Class
