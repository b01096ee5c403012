Imports System.IO

''' <summary>
''' The tool dialogs from the main window: check by condition, batch edit, virtual-tag batch
''' replace and word completion. Modal dialogs are driven from a timer once they are shown.
''' </summary>
Public Class ToolDialogTests

    ''' <summary>
    ''' Each call makes a new folder under the temp path, named from a fresh GUID. Tests that reuse
    ''' a file name (w.html, s.html, t1.html) therefore never collide. A sibling such as site.css or
    ''' more.css can be written beside the page, because the caller gets the full path back.
    ''' </summary>
    Private Function WriteFile(vName As String, vText As String) As String
        Dim xFolder As String = Path.Combine(Path.GetTempPath(), "mt-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(xFolder)
        Dim xPath As String = Path.Combine(xFolder, vName)
        File.WriteAllText(xPath, vText)
        Return xPath
    End Function

    ''' <summary>Runs vAct on the first shown form of type T, then lets the caller go on.</summary>
    Private Sub WhenShown(Of T As Form)(vAct As Action(Of T))
        ' The timer is set up before the menu click because PerformClick on a menu that opens a
        ' modal dialog returns only after the dialog closes. Tick runs on the UI thread inside
        ' that modal loop, polling every 100 ms until the dialog is visible.
        Dim xTimer As New Timer With {.Interval = 100}
        AddHandler xTimer.Tick,
            Sub()
                For Each xForm As Form In Application.OpenForms
                    If TypeOf xForm Is T AndAlso xForm.Visible Then
                        ' The timer stops before the action runs, so the action runs once even if
                        ' it opens its own message boxes, whose loops would otherwise keep
                        ' delivering ticks.
                        xTimer.Stop()
                        Try
                            vAct(CType(xForm, T))
                        Catch ex As Exception
                            Messages.Add("TEST " & ex.ToString())
                            xForm.Close()
                        End Try
                        ' Only the first visible form of type T is acted on.
                        Exit For
                    End If
                Next
            End Sub
        xTimer.Start()
    End Sub

    ''' <summary>
    ''' The walk is depth-first with each parent before its children, so texts come out in tree
    ''' order. In the li/a document, a checked li and its checked text child give {"li", "a"}. Texts
    ''' are trimmed because node texts may carry padding.
    ''' </summary>
    Private Function CheckedNodes(vNodes As TreeNodeCollection) As List(Of String)
        Dim xList As New List(Of String)
        For Each xNode As TreeNode In vNodes
            If xNode.Checked Then xList.Add(xNode.Text.Trim())
            xList.AddRange(CheckedNodes(xNode.Nodes))
        Next
        Return xList
    End Function

    ''' <summary>
    ''' GetItemText returns the text the box displays for each item, so comparisons match what a
    ''' user sees whatever the item objects are.
    ''' </summary>
    Private Function Items(vList As ListBox) As String()
        Return vList.Items.Cast(Of Object).Select(Function(x) vList.GetItemText(x)).ToArray()
    End Function

    ''' <summary>
    ''' Every item is set, not only the listed ones, so checks left by an earlier step are cleared.
    ''' An index outside the list has no effect.
    ''' </summary>
    Private Sub CheckOnly(vList As CheckedListBox, ParamArray vIndex() As Integer)
        For i As Integer = 0 To vList.Items.Count - 1
            vList.SetItemChecked(i, vIndex.Contains(i))
        Next
    End Sub

    ''' <summary>
    ''' The cells come as name/value pairs: ("class", "c", "title", "t") makes two rows. An odd
    ''' count would index past the end. Values are set directly rather than through the editing
    ''' control, and Rows.Clear first drops the previous step's rows.
    ''' </summary>
    Private Sub SetGrid(vGrid As DataGridView, ParamArray vCells() As String)
        vGrid.Rows.Clear()
        For i As Integer = 0 To vCells.Length - 1 Step 2
            Dim xRow As Integer = vGrid.Rows.Add()
            vGrid.Item(0, xRow).Value = vCells(i)
            vGrid.Item(1, xRow).Value = vCells(i + 1)
        Next
    End Sub

    Private Function Start() As FormMarkupMain
        ' Clearing first means each test's Assert.Empty(Messages) sees only what its own window
        ' produced.
        Messages.Clear()
        Return StartMainWindow()
    End Function

    ''' <summary>The virtual-tag replace runs only with one window open: other tests' windows are closed unsaved.</summary>
    Private Function StartAlone() As FormMarkupMain
        ' The loop runs over a copy of gForms' values, so closing windows during the loop does not
        ' disturb the enumeration.
        For Each xOther As FormMarkupMain In gForms.Values.Cast(Of FormMarkupMain)().ToList()
            If xOther.App IsNot Nothing Then xOther.App.Undo.UpdateFlag = False
            xOther.Close()
        Next
        Return Start()
    End Function

    ''' <summary>
    ''' The li condition plus the ul condition one level up match only the li under ul, not the one
    ''' under ol. The preview therefore lists one &lt;li&gt;, and AllOn checks that node and its
    ''' text child a.
    ''' </summary>
    <Fact>
    Public Sub CheckByConditionWithAncestorTargetChecksMatchingSubtrees()
        Dim xForm As FormMarkupMain = Start()
        Try
            Assert.True(xForm.LoadSource(WriteFile("a.html", "<html><body><ul><li>a</li></ul><ol><li>b</li></ol></body></html>")))
            Dim xPreview As String() = Nothing
            WhenShown(Of FormSelect)(
                Sub(f)
                    f.chkTag.Checked = True
                    f.txtSearchString.Text = "li"
                    ' The second condition targets the node one level up.
                    f.btnAddCondition.PerformClick()
                    f.chkTag.Checked = True
                    f.txtSearchString.Text = "ul"
                    f.btnPreview.PerformClick()
                    xPreview = Items(f.lstIdent)
                    f.cboAction.SelectedValue = "AllOn"
                    f.btnOk.PerformClick()
                End Sub)
            ' This call blocks until the dialog closes, so xPreview is filled by the time the
            ' asserts run.
            xForm.mnuCheckCondition.PerformClick()
            Assert.Empty(Messages)
            Assert.Equal({"<li>"}, xPreview)
            Assert.Equal({"li", "a"}, CheckedNodes(xForm.TreeView1.Nodes).ToArray())
        Finally
            xForm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The list items are, in order: 0 div, 1 first p, 2 second p, 3 span.
    ''' </summary>
    <Fact>
    Public Sub BatchEditAppliesEachOperationToCheckedTagsOnly()
        Dim xForm As FormMarkupMain = Start()
        Try
            Assert.True(xForm.LoadSource(WriteFile("b.html", "<div><p class=""a b"" id=""x"">t</p><p class=""xb a"">u</p><span class=""a"">v</span></div>")))
            Dim xSteps As New List(Of String)
            WhenShown(Of FormAttributeEditor)(
                Sub(f)
                    ' Equal texts must keep their own marks: only the second <p> is checked.
                    f.lstIdent.Items.Clear()
                    f.AppAttributeEditor.UpdateIdentList()
                    ' Index 2 is checked alone straight after the refill, to show the mark lands
                    ' on that item and not on the first p, whose text can look the same.
                    CheckOnly(f.lstIdent, 2)
                    Assert.Equal({2}, f.lstIdent.CheckedIndices.Cast(Of Integer).ToArray())
                    CheckOnly(f.lstIdent, 1, 2)
                    ' The partial delete removes the word b from "a b", leaving "a". It leaves "xb
                    ' a" alone because xb is a different word, as the first expected step shows.
                    SetGrid(f.grdMarkupProperty, "class", "b")
                    f.mnuUpdateAttributePartialDelete.PerformClick()
                    xSteps.Add(String.Join("", Items(f.lstIdent)))
                    CheckOnly(f.lstIdent, 1, 2)
                    SetGrid(f.grdMarkupProperty, "class", "c", "title", "t")
                    ' The update sets class to c and adds title t on both p tags. The add-value
                    ' step below then appends d, giving class "c d" and the second expected step.
                    f.mnuUpdateAttribute.PerformClick()
                    CheckOnly(f.lstIdent, 1, 2)
                    SetGrid(f.grdMarkupProperty, "class", "d")
                    f.mnuUpdateAttributeAddValue.PerformClick()
                    xSteps.Add(String.Join("", Items(f.lstIdent)))
                    ' Only the first p is checked when id is deleted, and only it had an id. The
                    ' rename to h2 then keeps each tag's attributes.
                    CheckOnly(f.lstIdent, 1)
                    SetGrid(f.grdMarkupProperty, "id", "")
                    f.mnuDeleteAttribute.PerformClick()
                    CheckOnly(f.lstIdent, 1, 2)
                    f.txtTag.Text = "h2"
                    f.mnuUpdateIdent.PerformClick()
                    xSteps.Add(String.Join("", Items(f.lstIdent)))
                    CheckOnly(f.lstIdent, 2)
                    ' Clearing attributes on index 2 alone strips every attribute from the second
                    ' h2, giving the bare <h2> of the last step.
                    f.mnuClearAttribute.PerformClick()
                    xSteps.Add(String.Join("", Items(f.lstIdent)))
                    f.btnClose.PerformClick()
                End Sub)
            xForm.mnuAttributeEditor.PerformClick()
            Assert.Empty(Messages)
            Assert.Equal({
                "<div><p class=""a"" id=""x""><p class=""xb a""><span class=""a"">",
                "<div><p class=""c d"" id=""x"" title=""t""><p class=""c d"" title=""t""><span class=""a"">",
                "<div><h2 class=""c d"" title=""t""><h2 class=""c d"" title=""t""><span class=""a"">",
                "<div><h2 class=""c d"" title=""t""><h2><span class=""a"">"}, xSteps.ToArray())
            ' The first child of the div node reading h2 shows the rename reached the tree as well
            ' as the dialog's list.
            Dim xDiv As TreeNode = xForm.TreeView1.Nodes(0).Nodes(0)
            Assert.Equal("h2", xDiv.Nodes(0).Text.Trim())
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub BatchEditRefusesDuplicateSelector()
        Dim xForm As FormMarkupMain = Start()
        Try
            ' The source type is switched before loading, so the file is read as a stylesheet and
            ' the list holds selectors.
            xForm.ToolStripSourceType.Text = "CSS"
            Assert.True(xForm.LoadSource(WriteFile("c.css", ".a { color: red; border: 1px solid red; }" & vbLf & ".b { color: blue; }" & vbLf)))
            Dim xList As String() = Nothing
            Dim xPartial As String = Nothing
            WhenShown(Of FormAttributeEditor)(
                Sub(f)
                    ' A partial delete takes the word out and keeps its neighbours apart.
                    CheckOnly(f.lstIdent, 0)
                    ' Removing solid from "1px solid red" leaves "1px red": one space goes with
                    ' the word. The item text is the compact form shown in the first assertion.
                    SetGrid(f.grdCssProperty, "border", "solid")
                    f.mnuUpdateAttributePartialDelete.PerformClick()
                    xPartial = Items(f.lstIdent)(0)
                    CheckOnly(f.lstIdent, 1)
                    ' Renaming .b to .a would give two .a selectors. The list keeps two items with
                    ' the second still .b, and a message with the given prefix is shown.
                    f.txtSelector.Text = ".a"
                    f.mnuUpdateIdent.PerformClick()
                    xList = Items(f.lstIdent)
                    f.btnClose.PerformClick()
                End Sub)
            xForm.mnuAttributeEditor.PerformClick()
            Assert.Equal(".a{color:red; border:1px red;}", xPartial)
            Assert.Equal(2, xList.Length)
            Assert.StartsWith(".b", xList(1))
            Assert.Contains(Messages, Function(m) m.StartsWith("重複するセレクタがあったため"))
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub BatchEditFromTheTopNodeIsUndoneInOneStep()
        ' The same steps run once on markup and once on a stylesheet, each with its own window.
        For Each xCss As Boolean In {False, True}
            Dim xForm As FormMarkupMain = Start()
            Try
                If xCss Then xForm.ToolStripSourceType.Text = "CSS"
                Assert.True(xForm.LoadSource(If(xCss, WriteFile("u.css", ".a { color: red; }" & vbLf & ".b { color: blue; }" & vbLf), WriteFile("u.html", "<div><p class=""a"">t</p><span>v</span></div>"))))
                ' A tag (or selector) is selected: its panel is compared with the node before undoing.
                Dim xTag As TreeNode = xForm.TreeView1.Nodes(0).Nodes(0)
                xForm.TreeView1.SelectedNode = xTag
                xForm.SaveAndShowNodeAndPanel(xTag)
                ' xSource serialises the whole tree from the Top node with no save check, giving
                ' text that can be compared before and after.
                Dim xSource As Func(Of String) = Function() xForm.App.CopySource(xForm.App.TreeCtrl.GetNode("Top"), AppBaseApplicationClass.enumSaveFileCheckMode.None)
                Dim xBefore As String = xSource()
                WhenShown(Of FormAttributeEditor)(
                    Sub(f)
                        CheckOnly(f.lstIdent, 0, 1)
                        ' Typed into the new-row line, 空の値 left untouched: an existing name and a new one.
                        Dim xGrid As DataGridView = If(xCss, f.grdCssProperty, f.grdMarkupProperty)
                        ' Each triple is row, column and text. Row 0 gets an existing name (class
                        ' or color) with value z, and row 1 a new name (data-n or margin) with
                        ' value 7. BeginEdit, EditingControl and EndEdit take the same route as
                        ' typing, unlike SetGrid.
                        For Each xCell As String() In {({"0", "0", If(xCss, "color", "class")}), ({"0", "1", "z"}), ({"1", "0", If(xCss, "margin", "data-n")}), ({"1", "1", "7"})}
                            xGrid.CurrentCell = xGrid.Rows(CInt(xCell(0))).Cells(CInt(xCell(1)))
                            xGrid.BeginEdit(False)
                            xGrid.EditingControl.Text = xCell(2)
                            xGrid.EndEdit()
                        Next
                        f.mnuUpdateAttribute.PerformClick()
                        ' Item 1 (the p, or .b) is renamed after the attribute update. The HTML
                        ' check below expects the renamed tag to carry both new attributes.
                        CheckOnly(f.lstIdent, 1)
                        If xCss Then f.txtSelector.Text = ".q" Else f.txtTag.Text = "h2"
                        f.mnuUpdateIdent.PerformClick()
                        f.btnClose.PerformClick()
                    End Sub)
                xForm.mnuAttributeEditor.PerformClick()
                Assert.Contains(If(xCss, ".q{", "<h2 class=""z"" data-n=""7"">"), xSource())
                xForm.TreeView1.Focus()
                ' A single undo must bring back xBefore exactly, so the update and the rename made
                ' in the dialog are undone as one step.
                xForm.mnuUndo.PerformClick()
                Assert.Empty(Messages)
                Assert.Equal(xBefore, xSource())
            Finally
                Discard(xForm)
            End Try
        Next
    End Sub

    <Fact>
    Public Sub VirtualTagReplaceRewritesTwoTargetsWithTheSettingsPrefix()
        Dim xForm As FormMarkupMain = StartAlone()
        Dim xWrite As MarkupTreeLib.BelvoRo.VB.DataClass = Nothing
        Try
            ' The write setting's txtVirtualTag value becomes "#vt", so blocks are marked <!--#vt
            ' ... -->. Finally puts back "#tag", the marker the other virtual-tag tests use.
            xWrite = CType(xForm.App, AppMarkupApplicationClass).GetWriteSetting().Thread("txtVirtualTag")
            xWrite.AddData("#vt", "Text")
            Dim xBlock As String = "<!--#vt vcommon name=""m"" --><ul><li>new</li></ul><!--#vt /vcommon -->"
            Dim xSource As String = WriteFile("s.html", "<div>" & xBlock & "</div>")
            Assert.True(xForm.LoadSource(xSource))
            ' t1 holds a block between two p tags, and t2 a block whose start comment is followed
            ' by a newline. After the run, each block body should equal the source's, with the
            ' text around it unchanged.
            Dim xTargets As String() = {
                WriteFile("t1.html", "<p>1</p><!--#vt vcommon name=""m"" --><b>old</b><!--#vt /vcommon --><p>1</p>"),
                WriteFile("t2.html", "<!--#vt vcommon name=""m"" -->" & vbLf & "old<!--#vt /vcommon -->")}
            Dim xRows As String() = Nothing
            WhenShown(Of FormVTagBatchReplace)(
                Sub(f)
                    Assert.Equal(1, f.lstReplaceVTag.Items.Count)
                    ' A file drop is simulated by calling the private drag-drop handler through
                    ' reflection, with a FileDrop data object carrying both paths.
                    Dim xDrop As New DragEventArgs(New DataObject(DataFormats.FileDrop, xTargets), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
                    f.GetType().GetMethod("livTarget_DragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.livTarget, xDrop})
                    f.btnExec.PerformClick()
                    ' Each row yields its Result and Message subitem texts, joined by a space.
                    xRows = f.livTarget.Items.Cast(Of ListViewItem).Select(Function(x) x.SubItems("Result").Text & " " & x.SubItems("Message").Text).ToArray()
                    f.btnCancel.PerformClick()
                End Sub)
            xForm.mnuVTagBatchReplace.PerformClick()
            Assert.Empty(Messages)
            Assert.Equal({"OK 完了", "OK 完了"}, xRows)
            Assert.Equal("<p>1</p>" & xBlock & "<p>1</p>", File.ReadAllText(xTargets(0)))
            Assert.Equal(xBlock, File.ReadAllText(xTargets(1)))
        Finally
            If xWrite IsNot Nothing Then xWrite.AddData("#tag", "Text")
            ' The dialog reference is reset so the next virtual-tag test finds none held, as the
            ' nested-block test asserts.
            gFormVTagBatchReplace = Nothing
            xForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub VirtualTagReplaceRefusesNestedBlocks()
        Dim xForm As FormMarkupMain = StartAlone()
        Try
            Assert.True(xForm.LoadSource(WriteFile("n.html", "<!--#tag vcommon name=""a"" --><!--#tag vcommon name=""b"" --><i>x</i><!--#tag /vcommon --><!--#tag /vcommon -->")))
            ' Blocks named a and b nested inside each other are refused with the given message,
            ' and no dialog is kept.
            xForm.mnuVTagBatchReplace.PerformClick()
            Assert.Contains(Messages, Function(m) m.StartsWith("仮想タグ「vcommon」が入れ子になっているか"))
            Assert.Null(gFormVTagBatchReplace)

            ' A start tag whose end tag the check does not take (the tree takes it in any case) is
            ' refused too; a comment starting with the marker in another case keeps its text.
            Discard(xForm)
            xForm = StartAlone()
            ' The start marker is lower case, the end marker upper case, and the last comment uses
            ' the marker in upper case.
            Assert.True(xForm.LoadSource(WriteFile("u.html", "<p>1</p><!--#tag vcommon name=""a"" --><i>x</i><!--#tag /VCOMMON --><!--#TAG b-->")))
            Assert.Contains("<!--#TAG b-->", xForm.App.CopySource(xForm.App.TreeCtrl.GetNode("Top"), AppBaseApplicationClass.enumSaveFileCheckMode.None))
            ' DispTag is called directly on a dialog bound to this app. It returns False and shows
            ' the same nesting message.
            Assert.False(New FormVTagBatchReplace With {.App = xForm.App}.DispTag())
            Assert.Contains(Messages, Function(m) m.StartsWith("仮想タグ「vcommon」が入れ子になっているか"))
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub CompletionOffersTagNamesFromTheBundledLibraryAndClassesFromTheLinkedSheet()
        Dim xForm As FormMarkupMain = Start()
        Try
            Dim xPage As String = WriteFile("p.html", "<html><head><link rel=""stylesheet"" href=""site.css""></link></head><body><p class=""x"">t</p></body></html>")
            File.WriteAllText(Path.Combine(Path.GetDirectoryName(xPage), "site.css"), ".box { color: red; }" & vbLf & "#top { margin: 0; }" & vbLf & ".lead { color: blue; }" & vbLf)
            Assert.True(xForm.LoadSource(xPage))
            Dim xSearch As FormIncrementalSearch = xForm.App.FormIncrementalSearch

            ' The tag box: typing "di" lists the element names that contain it, "div" first match.
            xForm.TreeView1.SelectedNode = xForm.TreeView1.Nodes(0).Nodes(0)
            xForm.txtTag.Text = "di"
            GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(xForm.txtTag, {New KeyEventArgs(Keys.I)})
            Assert.Contains("div", Items(xSearch.lstWords))
            Assert.Contains("dialog", Items(xSearch.lstWords))
            Assert.DoesNotContain("p", Items(xSearch.lstWords))
            Assert.Equal("dialog", xSearch.lstWords.SelectedItem)

            ' A class value: the words come from the linked sheet's class selectors.
            With xForm.App.CssClassList
                .Clear()
                ' The "." argument gathers class selectors from the linked site.css. .box and
                ' .lead are kept, while #top is an id and is not.
                .GetCssClassList(xForm.App.Setting, ".")
                xSearch.MultiWord = True
                Dim xBox As New TextBox With {.Text = "x le"}
                ' With MultiWord set, only the last word "le" of "x le" is completed, so of box
                ' and lead only lead is offered.
                xSearch.DispWord(.Data, xBox)
            End With
            Assert.Equal({"lead"}, Items(xSearch.lstWords))

            ' A style block's @import is read from the page's folder, beside the block's own classes.
            Dim xStyled As String = WriteFile("s.html", "<html><head><style>@import ""more.css"";" & vbLf & ".inl { color: red; }</style></head><body><p class=""x"">t</p></body></html>")
            File.WriteAllText(Path.Combine(Path.GetDirectoryName(xStyled), "more.css"), ".extra { color: red; }" & vbLf)
            Assert.True(xForm.LoadSource(xStyled))
            With xForm.App.CssClassList
                .Clear()
                .GetCssClassList(xForm.App.Setting, ".")
                ' Classes come both from the sheet that @import names, read from the page's
                ' folder, and from the style block itself.
                Assert.True(.Data.Exists("extra"))
                Assert.True(.Data.Exists("inl"))
            End With
            Assert.Empty(Messages)
        Finally
            xForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DeletedConditionIsDroppedFromTheCheck()
        Dim xForm As FormMarkupMain = Start()
        Try
            Assert.True(xForm.LoadSource(WriteFile("d.html", "<html><body><ul><li>a</li></ul><ol><li>b</li></ol></body></html>")))
            Dim xTabs As String() = Nothing
            WhenShown(Of FormSelect)(
                Sub(f)
                    f.chkTag.Checked = True
                    f.txtSearchString.Text = "li"
                    f.btnAddCondition.PerformClick()
                    f.chkTag.Checked = True
                    f.txtSearchString.Text = "ul"
                    ' The delete button must lie inside Panel2's client area, or a user could not
                    ' reach it.
                    Assert.True(f.Panel2.ClientRectangle.Contains(f.btnDeleteCondition.Bounds), "条件削除 is out of sight")
                    f.btnDeleteCondition.PerformClick()
                    xTabs = f.TabControl1.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).Concat({CStr(f.btnDeleteCondition.Enabled)}).ToArray()
                    f.cboAction.SelectedValue = "AllOn"
                    f.btnOk.PerformClick()
                End Sub)
            xForm.mnuCheckCondition.PerformClick()
            Assert.Empty(Messages)
            Assert.Equal({"条件1", "False"}, xTabs)
            ' With the ul condition gone only the li condition is left, so both li nodes and their
            ' text children are checked.
            Assert.Equal({"li", "a", "li", "b"}, CheckedNodes(xForm.TreeView1.Nodes).ToArray())
        Finally
            xForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub VirtualTagReplaceClearEmptiesTheTargetList()
        Dim xForm As FormMarkupMain = StartAlone()
        Try
            Assert.True(xForm.LoadSource(WriteFile("s.html", "<!--#tag vcommon name=""m"" --><b>x</b><!--#tag /vcommon -->")))
            Dim xTargets As String() = {WriteFile("t1.html", "<p>1</p>"), WriteFile("t2.html", "<p>2</p>"), WriteFile("t3.html", "<p>3</p>")}
            Dim xCounts As New List(Of Integer)
            WhenShown(Of FormVTagBatchReplace)(
                Sub(f)
                    Dim xDrop As New DragEventArgs(New DataObject(DataFormats.FileDrop, xTargets), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
                    f.GetType().GetMethod("livTarget_DragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.livTarget, xDrop})
                    xCounts.Add(f.livTarget.Items.Count)
                    f.btnTargetClear.PerformClick()
                    xCounts.Add(f.livTarget.Items.Count)
                    f.btnCancel.PerformClick()
                End Sub)
            xForm.mnuVTagBatchReplace.PerformClick()
            Assert.Empty(Messages)
            ' Three dropped files give three rows, and the clear button leaves none.
            Assert.Equal({3, 0}, xCounts.ToArray())
        Finally
            gFormVTagBatchReplace = Nothing
            xForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WordPickedFromCompletionListGoesIntoTheBox()
        Dim xForm As FormMarkupMain = Start()
        Try
            Assert.True(xForm.LoadSource(WriteFile("w.html", "<html><body></body></html>")))
            Dim xSearch As FormIncrementalSearch = xForm.App.FormIncrementalSearch
            xForm.TreeView1.SelectedNode = xForm.TreeView1.Nodes(0).Nodes(0)
            xForm.txtTag.Text = "di"
            GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(xForm.txtTag, {New KeyEventArgs(Keys.I)})
            Assert.True(xSearch.Visible)
            xSearch.lstWords.SelectedItem = "div"
            ' OnDoubleClick is invoked through reflection to act as a double-click on the selected
            ' word. It should put "div" into the tag box and hide the list.
            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(xSearch.lstWords, {EventArgs.Empty})
            Assert.Equal("div", xForm.txtTag.Text)
            Assert.False(xSearch.Visible)
            Assert.Empty(Messages)
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub BatchEditErasesEveryNamedAttributeAndNoOther()
        Dim xForm As FormMarkupMain = Start()
        Try
            Assert.True(xForm.LoadSource(WriteFile("e.html", "<div id=""a"" class=""b"" lang=""c""><img src=""s"" alt=""t"" title=""u"" width=""1""></div>")))
            Dim xList As String = Nothing
            WhenShown(Of FormAttributeEditor)(
                Sub(f)
                    CheckOnly(f.lstIdent, 0, 1)
                    ' Values are left empty: the delete works by name only. Here it removes five
                    ' names across the div and the img, leaving lang and width.
                    SetGrid(f.grdMarkupProperty, "id", "", "class", "", "src", "", "alt", "", "title", "")
                    f.mnuDeleteAttribute.PerformClick()
                    xList = String.Join("", Items(f.lstIdent))
                    f.btnClose.PerformClick()
                End Sub)
            xForm.mnuAttributeEditor.PerformClick()
            Assert.Empty(Messages)
            Assert.Equal("<div lang=""c""><img width=""1"">", xList)
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub BatchEditFromTheTopIsKeptOnTheSelectedNodeWhenSaved()
        Dim xForm As FormMarkupMain = Start()
        ' Saved with no first-save question.
        Dim xAsk As String = gConfig.Thread("Home").Thread("HomeType").Thread("chkFirstSaveCheck").DataValue("Checked")
        Try
            Dim xPath As String = WriteFile("k.html", "<div><p>t</p><span>v</span></div>")
            Assert.True(xForm.LoadSource(xPath))
            Dim xDiv As TreeNode = xForm.TreeView1.Nodes(0).Nodes(0)
            xForm.TreeView1.SelectedNode = xDiv
            xForm.SaveAndShowNodeAndPanel(xDiv)
            Dim xSource As Func(Of String) = Function() xForm.App.CopySource(xForm.App.TreeCtrl.GetNode("Top"), AppBaseApplicationClass.enumSaveFileCheckMode.None)
            Dim xBefore As String = xSource()
            WhenShown(Of FormAttributeEditor)(
                Sub(f)
                    ' Items 0 to 2 are div, p and span. The saved file must show data-k on all
                    ' three.
                    CheckOnly(f.lstIdent, 0, 1, 2)
                    SetGrid(f.grdMarkupProperty, "data-k", "1")
                    f.mnuUpdateAttribute.PerformClick()
                    f.btnClose.PerformClick()
                End Sub)
            xForm.mnuAttributeEditor.PerformClick()
            gConfig.Thread("Home").Thread("HomeType").Thread("chkFirstSaveCheck").AddData("False", "Checked")
            xForm.mnuFileSave.PerformClick()
            Dim xSaved As String = File.ReadAllText(xPath)
            For Each xTag As String In {"div", "p", "span"}
                Assert.Contains("<" & xTag & " data-k=""1"">", xSaved)
            Next
            xForm.TreeView1.Focus()
            ' Even after saving, one undo restores the tree text from before the batch edit.
            xForm.mnuUndo.PerformClick()
            Assert.Empty(Messages)
            Assert.Equal(xBefore, xSource())
        Finally
            gConfig.Thread("Home").Thread("HomeType").Thread("chkFirstSaveCheck").AddData(xAsk, "Checked")
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub BatchEditFilterBoxesHaveTheirWidthAndNarrowTheList()
        Dim xForm As FormMarkupMain = Start()
        Try
            Assert.True(xForm.LoadSource(WriteFile("w.html", "<div><p>t</p><span>v</span></div>")))
            Dim xWidths As Integer() = Nothing
            Dim xList As String() = Nothing
            WhenShown(Of FormAttributeEditor)(
                Sub(f)
                    ' The filter boxes' widths are read before any text is typed into them.
                    xWidths = {f.txtTargetString.Width, f.txtTargetLevel.Width}
                    f.txtTargetString.Text = "span"
                    f.ToolStripButton2.PerformClick()
                    xList = Items(f.lstIdent)
                    f.txtTargetString.Text = ""
                    f.txtTargetLevel.Text = "2"
                    ' Level 2 lists only the div, so the top node counts as level 1. "2,2, 3" then
                    ' gives div once, followed by the level-3 p and span.
                    f.ToolStripButton2.PerformClick()
                    xList = xList.Concat(Items(f.lstIdent)).ToArray()
                    ' A level given twice, or after a space, is taken once.
                    f.txtTargetLevel.Text = "2,2, 3"
                    f.ToolStripButton2.PerformClick()
                    xList = xList.Concat(Items(f.lstIdent)).ToArray()
                    f.btnClose.PerformClick()
                End Sub)
            xForm.mnuAttributeEditor.PerformClick()
            Assert.Empty(Messages)
            Assert.Equal({200, 100}, xWidths)
            Assert.Equal({"<span>", "<div>", "<div>", "<p>", "<span>"}, xList)
        Finally
            xForm.Close()
        End Try
    End Sub

End Class
