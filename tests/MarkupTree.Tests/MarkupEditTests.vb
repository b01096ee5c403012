Imports System.IO

''' <summary>
''' Editing a markup document: tree commands, Edit menu, undo, property panels, the attribute
''' grid's menus, image drop, node drops and the modified flag, each through the program's own
''' menus and handlers on a document opened from a file.
''' </summary>
Public Class MarkupEditTests

    ''' <summary>
    ''' The document as written to disk, unindented. Source gives it back as Original: each nesting
    ''' level adds two spaces, and the inline `&lt;p&gt;Hello&lt;/p&gt;` comes back as three lines
    ''' with "Hello" on its own line.
    ''' </summary>
    Private Const Doc As String = "<html>" & vbLf & "<body>" & vbLf & "<div id=""main"" class=""c1"">" & vbLf & "<p>Hello</p>" & vbLf & "<!--note -->" & vbLf & "</div>" & vbLf & "</body>" & vbLf & "</html>" & vbLf

    ''' <summary>
    ''' Each call writes the text to a new temporary .html file, so windows opened in one test never
    ''' share a path. The "N" format gives the GUID as 32 hex digits with no hyphens.
    ''' </summary>
    Private Shared Function Open(vText As String) As FormMarkupMain
        Dim xForm As FormMarkupMain = StartMainWindow()
        Dim xPath As String = Path.Combine(Path.GetTempPath(), "mt-edit-" & Guid.NewGuid().ToString("N") & ".html")
        File.WriteAllText(xPath, vText)
        ' If the window has no App, the joined Messages become the failure text, so the cause
        ' shows in the test output.
        Assert.True(xForm.App IsNot Nothing, String.Join("|", Messages))
        Assert.True(xForm.LoadSource(xPath))
        ' Shows the panel of whichever node loading left selected. Tests then start from the same
        ' state as after a click on that node.
        xForm.SaveAndShowNodeAndPanel(xForm.TreeView1.SelectedNode)
        Return xForm
    End Function


    ' First node, depth first, whose caption starts with vText.
    Private Shared Function Find(vNodes As TreeNodeCollection, vText As String) As TreeNode
        ' The search is depth-first and pre-order, so a node is tested before its children.
        ' Searching from the root for "p" therefore returns the first p in document order. Tests
        ' scope the search to a parent's Nodes when a pasted copy might come first.
        For Each xNode As TreeNode In vNodes
            ' A plain prefix match. "div" also matches any later caption that starts with "div",
            ' but the first one in document order wins.
            If xNode.Text.StartsWith(vText) Then Return xNode
            Dim xFound As TreeNode = Find(xNode.Nodes, vText)
            If xFound IsNot Nothing Then Return xFound
        Next
        Return Nothing
    End Function

    ' Right-click on the node (as TreeView1_MouseClick) and click the menu item with that tag.
    Private Shared Sub Command(vForm As FormMarkupMain, vNode As TreeNode, vTag As String)
        ' The selection is set before the menu is built, as a right-click does, so the command
        ' applies to vNode.
        vForm.TreeView1.SelectedNode = vNode
        vForm.App.CreateContextMenu(vNode)
        ' If the menu has no item with that tag, Item yields Nothing, as ClickContextMenu in the
        ' settings tests relies on. PerformClick then fails with a NullReferenceException, so a
        ' mistyped tag fails the test at once.
        Item(vForm.App.ContextMenu.ContextMenuStrip.Items, vTag).PerformClick()
        ' Lets the window process messages queued by the command before the test reads the tree or
        ' the clipboard.
        Application.DoEvents()
    End Sub

    ' Click on the node: it is selected and its panel shown.
    Private Shared Sub Show(vForm As FormMarkupMain, vNode As TreeNode)
        vForm.TreeView1.SelectedNode = vNode
        vForm.SaveAndShowNodeAndPanel(vNode)
    End Sub

    Private Shared Sub Undo(vForm As FormMarkupMain, vTimes As Integer)
        ' The tree takes focus before the undo clicks, so they are made with the tree as the
        ' active control.
        vForm.TreeView1.Focus()
        ' Each click reverts one recorded step, so vTimes must equal the number of undoable edits
        ' the test made.
        For i As Integer = 1 To vTimes
            vForm.mnuUndo.PerformClick()
        Next
    End Sub

    Private Shared Function Source(vForm As FormMarkupMain) As String
        ' Serialises the whole document from the "Top" node with no save-file check, then turns
        ' CRLF into LF so the text compares directly with strings built by Lines.
        Return vForm.App.CopySource(vForm.App.TreeCtrl.GetNode("Top"), AppBaseApplicationClass.enumSaveFileCheckMode.None).Replace(vbCrLf, vbLf)
    End Function

    Private Shared Function Lines(ParamArray vLines() As String) As String
        ' Adds a trailing LF to match the last line of Doc. For example, Lines("a", "b") gives "a"
        ' & vbLf & "b" & vbLf.
        Return String.Join(vbLf, vLines) & vbLf
    End Function

    ''' <summary>
    ''' What Source returns for the unedited Doc. Tests compare against it after undoing to show
    ''' that every edit was reverted.
    ''' </summary>
    Private Shared ReadOnly Original As String = Lines("<html>", "  <body>", "    <div id=""main"" class=""c1"">", "      <p>", "        Hello", "      </p>", "      <!--note -->", "    </div>", "  </body>", "</html>")

    <Fact>
    Public Sub InsertOfEachKindBeforeAfterInsideIsUndone()
        Dim xForm As FormMarkupMain = Open(Doc)
        Try
            ' Eleven commands, all applied to div. Prev* commands put a node immediately before
            ' div and Next* commands put one immediately after it, so later ones sit nearer div.
            ' The rest append inside div in call order. For example, PrevInsert, PrevCommentInsert
            ' and PrevASPInsert leave newtag, then the comment, then ASP ahead of div.
            For Each xTag As String In {"PrevInsert", "NextInsert", "Insert", "PrevCommentInsert", "TextInsert", "PrevASPInsert", "NextPHPInsert", "ExclamationInsert", "QuestionInsert", "ConditionalSectionInsert", "VirtualTagInsert"}
                Command(xForm, Find(xForm.TreeView1.Nodes, "div"), xTag)
            Next
            Assert.Empty(Messages)
            ' Before div are the three Prev* nodes. Inside div, after the original p and comment,
            ' come the six inside inserts in loop order. The virtual tag shows as a pair of
            ' comment lines. After div come PHP and then newtag, because NextPHPInsert ran last.
            Assert.Equal(Lines("<html>", "  <body>", "    <newtag>", "    </newtag>", "    <!--コメント-->", "    <%'ASP%>",
                               "    <div id=""main"" class=""c1"">", "      <p>", "        Hello", "      </p>", "      <!--note -->",
                               "      <newtag>", "      </newtag>", "      テキスト", "      <!>", "      <??>", "      <![]>",
                               "      <!--#tag newtag -->", "      <!--#tag /newtag -->", "    </div>",
                               "    <?#PHP?>", "    <newtag>", "    </newtag>", "  </body>", "</html>"), Source(xForm))
            Assert.True(xForm.App.Undo.UpdateFlag)
            ' One undo for each of the eleven inserts.
            Undo(xForm, 11)
            Assert.Equal(Original, Source(xForm))
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub CutCopyPasteDeleteAndMoveAreUndone()
        Dim xForm As FormMarkupMain = Open(Doc)
        Try
            ' With nothing on the clipboard the pastes change nothing and show nothing.
            Clipboard.Clear()
            ' With the clipboard cleared, none of the three pastes may add a node or show a
            ' message.
            For Each xTag As String In {"Paste", "PrevPaste", "NextPaste"}
                Command(xForm, Find(xForm.TreeView1.Nodes, "div"), xTag)
            Next
            Assert.Empty(Messages)
            Assert.Equal(Original, Source(xForm))
            ' The copied text is the p subtree serialised from indent zero, whatever its depth in
            ' the document.
            Command(xForm, Find(xForm.TreeView1.Nodes, "p"), "Copy")
            Assert.Equal(Lines("<p>", "  Hello", "</p>"), Clipboard.GetText().Replace(vbCrLf, vbLf))
            ' PrevPaste puts the copied p before div, making p the first child of body.
            Command(xForm, Find(xForm.TreeView1.Nodes, "div"), "PrevPaste")
            ' Up swaps div with the pasted p above it, so div is body's first child again and the
            ' pasted p follows it.
            Command(xForm, Find(xForm.TreeView1.Nodes, "div"), "Up")
            Assert.Equal("div", Find(xForm.TreeView1.Nodes, "body").Nodes(0).Text.Trim())
            ' Cutting the comment removes it from div. NextPaste puts a copy after div, ahead of
            ' the pasted p, and Paste on div appends a second copy inside div after its p.
            Command(xForm, Find(xForm.TreeView1.Nodes, "note"), "Cut")
            Command(xForm, Find(xForm.TreeView1.Nodes, "div"), "NextPaste")
            Command(xForm, Find(xForm.TreeView1.Nodes, "div"), "Paste")
            ' The search is scoped to div's children so that the original p inside div is deleted,
            ' not the pasted p under body.
            Command(xForm, Find(Find(xForm.TreeView1.Nodes, "div").Nodes, "p"), "Delete")
            Assert.Empty(Messages)
            Assert.Equal(Lines("<html>", "  <body>", "    <div id=""main"" class=""c1"">", "      <!--note -->", "    </div>",
                               "    <!--note -->", "    <p>", "      Hello", "    </p>", "  </body>", "</html>"), Source(xForm))
            ' The tree shows the same as the data: a deleted node leaves the tree.
            Assert.Equal(1, Find(xForm.TreeView1.Nodes, "div").Nodes.Count)
            ' Six undoable steps: PrevPaste, Up, Cut, NextPaste, Paste and Delete. Copy is not
            ' counted.
            Undo(xForm, 6)
            Assert.Equal(Original, Source(xForm))
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub OnlyCheckedCommandsFromNodeAndEditMenu()
        Dim xForm As FormMarkupMain = Open(Doc)
        Try
            Dim xDiv As TreeNode = Find(xForm.TreeView1.Nodes, "div")
            ' AllCheck on div checks its descendants, including the comment below it.
            Command(xForm, xDiv, "AllCheck")
            Assert.True(Find(xForm.TreeView1.Nodes, "note").Checked)
            Command(xForm, xDiv, "AllUnCheck")
            Find(xDiv.Nodes, "p").Checked = True
            ' Only p is checked, so the copy holds p's tags without its unchecked "Hello" child.
            Command(xForm, xDiv, "CopyOnlyChecked")
            Assert.Equal(Lines("  <p>", "  </p>"), Clipboard.GetText().Replace(vbCrLf, vbLf))
            ' Deleting only the checked p keeps its unchecked child. "Hello" moves up into div in
            ' p's place.
            Command(xForm, xDiv, "DeleteOnlyChecked")
            Assert.Equal(Lines("<html>", "  <body>", "    <div id=""main"" class=""c1"">", "      Hello", "      <!--note -->", "    </div>", "  </body>", "</html>"), Source(xForm))
            ' One undo restores the whole delete-only-checked step.
            Undo(xForm, 1)
            Assert.Equal(Original, Source(xForm))
            ' Edit menu: from the top node.
            xForm.mnuAllUnCheck.PerformClick()
            Find(xForm.TreeView1.Nodes, "note").Checked = True
            ' From the Edit menu, the command acts on the whole document, so the checked comment
            ' is cut wherever it is.
            xForm.mnuCutOnlyChecked.PerformClick()
            Assert.Equal("<!--note -->", Clipboard.GetText().Trim())
            Assert.DoesNotContain("note", Source(xForm))
            Undo(xForm, 1)
            Assert.Equal(Original, Source(xForm))
            Assert.Empty(Messages)
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub PanelEditIsKeptCaptionFollowsAndUndoRestores()
        Dim xForm As FormMarkupMain = Open(Doc)
        Try
            Dim xDiv As TreeNode = Find(xForm.TreeView1.Nodes, "div")
            Show(xForm, xDiv)
            ' Both attribute rows are shown (the new-row line comes last).
            Assert.Equal(3, xForm.grdMarkupProperty.Rows.Count)
            ' Typing into the tag box changes nothing yet. The text is stored in div when another
            ' node is shown.
            xForm.txtTag.Text = "section"
            Dim xP As TreeNode = Find(xDiv.Nodes, "p")
            Show(xForm, xP)
            ' Showing p saves the panel into div first, so div's caption already reads "section".
            Assert.StartsWith("section", xDiv.Text)
            Assert.Contains("<section id=""main"" class=""c1"">", Source(xForm))
            ' The tag rename from the panel is one undoable step.
            Undo(xForm, 1)
            Assert.Equal(Original, Source(xForm))
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub AttributeRowAndCellMenus()
        Dim xForm As FormMarkupMain = Open(Doc)
        Try
            Dim xDiv As TreeNode = Find(xForm.TreeView1.Nodes, "div")
            Show(xForm, xDiv)
            Dim xGrid As DataGridView = xForm.grdMarkupProperty
            ' The third argument is the grid row. Row 1 is class="c1", so the row-header Copy puts
            ' `class="c1"` on the clipboard.
            xForm.App.PropertyClass.CreateRowHeaderMenu(Nothing, -1, 1)
            Item(xGrid.ContextMenuStrip.Items, "Copy").PerformClick()
            Assert.Equal("class=""c1""", Clipboard.GetText().Trim())
            xForm.App.PropertyClass.CreateRowHeaderMenu(Nothing, -1, 0)
            ' Insert at row 0 puts the copied row above it, giving class, id, class.
            Item(xGrid.ContextMenuStrip.Items, "Insert").PerformClick()
            Assert.Equal({"class", "id", "class"}, {CStr(xGrid.Rows(0).Cells(0).Value), CStr(xGrid.Rows(1).Cells(0).Value), CStr(xGrid.Rows(2).Cells(0).Value)})
            xForm.App.PropertyClass.CreateRowHeaderMenu(Nothing, -1, 0)
            Item(xGrid.ContextMenuStrip.Items, "Delete").PerformClick()
            xForm.App.PropertyClass.CreateRowHeaderMenu(Nothing, -1, 0)
            ' Deleting row 0 left id, class. InsertSpace then puts a blank row above them.
            Item(xGrid.ContextMenuStrip.Items, "InsertSpace").PerformClick()
            Assert.Equal({"", "id"}, {CStr(xGrid.Rows(0).Cells(0).Value), CStr(xGrid.Rows(1).Cells(0).Value)})
            ' Paste writes over the rows from the selected one down.
            xForm.App.PropertyClass.CreateRowHeaderMenu(Nothing, -1, 0)
            ' The clipboard still holds `class="c1"`, which overwrites the blank row 0 and leaves
            ' class, id.
            Item(xGrid.ContextMenuStrip.Items, "Paste").PerformClick()
            Assert.Equal({"class", "id"}, {CStr(xGrid.Rows(0).Cells(0).Value), CStr(xGrid.Rows(1).Cells(0).Value)})
            ' Cell menu: copy the id value into the blank row's value cell.
            xForm.App.PropertyClass.CreateCellMenu(Nothing, 1, 1)
            Item(xGrid.ContextMenuStrip.Items, "CellCopy").PerformClick()
            ' CellCopy took column 1 of row 1, the id value "main". CellPaste writes it into
            ' column 1 of row 0.
            xForm.App.PropertyClass.CreateCellMenu(Nothing, 1, 0)
            Item(xGrid.ContextMenuStrip.Items, "CellPaste").PerformClick()
            Assert.Equal("main", CStr(xGrid.Rows(0).Cells(1).Value))
            xForm.App.PropertyClass.CreateCellMenu(Nothing, 1, 0)
            ' CellDelete empties the value cell of row 0.
            Item(xGrid.ContextMenuStrip.Items, "CellDelete").PerformClick()
            Assert.Equal("", CStr(xGrid.Rows(0).Cells(1).Value))
            Assert.Empty(Messages)
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub DroppedImageAddsSrcWidthHeight()
        Dim xForm As FormMarkupMain = Open(Doc)
        Try
            ' The image sits next to the opened document, so the src value is the bare file name.
            Dim xImage As String = Path.Combine(Path.GetDirectoryName(xForm.App.OpenFilePath), "mt-edit-" & Guid.NewGuid().ToString("N") & ".png")
            Using xBitmap As New Bitmap(3, 2)
                ' A 3 by 2 bitmap, so the drop should add width 3 and height 2.
                xBitmap.Save(xImage, Imaging.ImageFormat.Png)
            End Using
            Dim xDiv As TreeNode = Find(xForm.TreeView1.Nodes, "div")
            Show(xForm, xDiv)
            Dim xData As New DataObject(DataFormats.FileDrop, New String() {xImage})
            ' A copy-drop of one file over the attribute grid, with no key state and zero
            ' coordinates. The handler reads only the dropped file list.
            xForm.App.PropertyClass.DragDrop(xForm.grdMarkupProperty, New DragEventArgs(xData, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            Assert.Empty(Messages)
            Dim xRows = xForm.grdMarkupProperty.Rows
            ' The new rows follow id and class, so src is row 2, width row 3 and height row 4.
            Assert.Equal({"src", Path.GetFileName(xImage)}, {CStr(xRows(2).Cells(0).Value), CStr(xRows(2).Cells(1).Value)})
            Assert.Equal({"width", "3", "height", "2"}, {CStr(xRows(3).Cells(0).Value), CStr(xRows(3).Cells(1).Value), CStr(xRows(4).Cells(0).Value), CStr(xRows(4).Cells(1).Value)})
        Finally
            Discard(xForm)
        End Try
    End Sub

    ' Raises TreeView1.DragDrop over vTarget as a drop does.
    Private Shared Sub Drop(vForm As FormMarkupMain, vTarget As TreeNode, vText As String)
        ' A point 2 pixels inside the target's bounds, converted to screen coordinates because
        ' DragEventArgs carries screen positions.
        Dim xAt As Point = vForm.TreeView1.PointToScreen(New Point(vTarget.Bounds.X + 2, vTarget.Bounds.Y + 2))
        ' The text is wrapped in a DataObject, and the allowed effects are all with Move as the
        ' effect.
        Dim xArgs As New DragEventArgs(New DataObject(vText), 0, xAt.X, xAt.Y, DragDropEffects.All, DragDropEffects.Move)
        ' Control.OnDragDrop is protected, so it is called by reflection. It raises TreeView1's
        ' DragDrop handler with these arguments.
        GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(vForm.TreeView1, {xArgs})
    End Sub

    <Fact>
    Public Sub NodeDroppedFromAnotherWindowIsInsertedAndDropOntoItselfIsRefused()
        Dim xFrom As FormMarkupMain = Open(Doc)
        Dim xTo As FormMarkupMain = Open(Doc)
        Try
            ' A collapsed child has empty bounds, so the tree is expanded first to give p a real
            ' point to drop on.
            xTo.TreeView1.ExpandAll()
            ' The dragged text, as ItemDrag makes it in the other window.
            Dim xNote As TreeNode = Find(xFrom.TreeView1.Nodes, "note")
            xFrom.SaveAndShowNodeAndPanel(xNote)
            ' The comment is selected and shown before CopySource, so the dragged text is the same
            ' as an ItemDrag would produce.
            Dim xText As String = xFrom.App.CopySource(xNote, AppBaseApplicationClass.enumSaveFileCheckMode.None)
            ' Dropped on p, the comment goes in before p and becomes div's first child.
            Drop(xTo, Find(xTo.TreeView1.Nodes, "p"), xText)
            Assert.Empty(Messages)
            Assert.Equal("note", Find(xTo.TreeView1.Nodes, "div").Nodes(0).Text.Trim())
            Assert.Contains("<div id=""main"" class=""c1"">" & vbLf & "      <!--note -->" & vbLf & "      <p>", Source(xTo))
            ' A node of this window dropped onto itself changes nothing.
            Dim xDiv As TreeNode = Find(xTo.TreeView1.Nodes, "div")
            ' Setting the private mDragNode to div makes the window treat the drop as a drag of
            ' its own div node.
            GetType(FormMarkupMain).GetField("mDragNode", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(xTo, xDiv)
            ' The drag action is reset, so any change after the drop can only come from this drop.
            gDragAction = enumDragAction.eNone
            xTo.SaveAndShowNodeAndPanel(xDiv)
            ' Div dropped onto itself must leave the drag action at eNone, meaning no move or copy
            ' took place.
            Drop(xTo, xDiv, xTo.App.CopySource(xDiv, AppBaseApplicationClass.enumSaveFileCheckMode.None))
            Assert.Equal(enumDragAction.eNone, gDragAction)
        Finally
            Discard(xFrom)
            Discard(xTo)
        End Try
    End Sub

    <Fact>
    Public Sub ModifiedDocumentAsksToSaveOnClose()
        Dim xForm As FormMarkupMain = Open(Doc)
        Try
            ' A freshly opened document is not modified.
            Assert.False(xForm.App.Undo.UpdateFlag)
            Command(xForm, Find(xForm.TreeView1.Nodes, "note"), "Delete")
            ' Earlier messages are cleared, so only those raised while closing are checked.
            Messages.Clear()
            xForm.Close()
            ' The save prompt names the open file.
            Assert.Contains(Path.GetFileName(xForm.App.OpenFilePath) & "は更新されています。保存しますか？", Messages)
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub TypedAttributeRowSurvivesLeavingAndReselectingTheNode()
        Dim xForm As FormMarkupMain = Open(Doc)
        Try
            Dim xP As TreeNode = Find(xForm.TreeView1.Nodes, "p")
            Show(xForm, xP)
            ' id / sec1 typed into the new-row line, 空の値 left untouched.
            Dim xGrid As DataGridView = xForm.grdMarkupProperty
            ' Each pair is a column index and its text. The tag p has no attributes, so row 0 is
            ' the new-row line, and both cells are typed into that row.
            For Each xCell As String() In {({"0", "id"}), ({"1", "sec1"})}
                xGrid.CurrentCell = xGrid.Rows(0).Cells(CInt(xCell(0)))
                xGrid.BeginEdit(False)
                xGrid.EditingControl.Text = xCell(1)
                xGrid.EndEdit()
            Next
            ' Leaves p for div, returns to p, then leaves again. The typed row must be stored by
            ' the first leave and survive the round trip.
            For Each xNode As TreeNode In {xP.Parent, xP, xP.Parent}
                Show(xForm, xNode)
            Next
            Assert.Empty(Messages)
            Assert.Equal({"p", "div"}, {xP.Text.Trim(), xP.Parent.Text.Trim()})
            Assert.Contains("<p id=""sec1"">", Source(xForm))
            ' Adding the attribute from the grid is one undoable step.
            Undo(xForm, 1)
            Assert.Equal(Original, Source(xForm))
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub TabAndEnterInTheNewRowLineKeepNameAndValueInOneRow()
        Dim xForm As FormMarkupMain = Open(Doc)
        Try
            Dim xBody As TreeNode = Find(xForm.TreeView1.Nodes, "body")
            Show(xForm, xBody)
            ' lang, Tab, ja, Enter typed from the new-row line, each key as the message loop hands it on.
            Dim xGrid As DataGridView = xForm.grdMarkupProperty
            ' Body has no attributes, so row 0 is the new-row line. The current cell is set only
            ' once, and Tab must move it on to the value cell.
            xGrid.CurrentCell = xGrid.Rows(0).Cells(0)
            ' Each entry is the text to type and the key that ends it: Tab after the name, Enter
            ' after the value.
            For Each xTyped As Object() In {({"lang", Keys.Tab}), ({"ja", Keys.Enter})}
                xGrid.BeginEdit(False)
                xGrid.EditingControl.Text = CStr(xTyped(0))
                ' &H100 is WM_KEYDOWN. PreProcessControlMessage sends the key through the editing
                ' control's preprocessing, as the message loop does before dispatch.
                xGrid.EditingControl.PreProcessControlMessage(Message.Create(xGrid.EditingControl.Handle, &H100, New IntPtr(CInt(xTyped(1))), IntPtr.Zero))
            Next
            Assert.Empty(Messages)
            ' Name and value share row 0. There are two rows in all: the new row and the new-row
            ' line. The current cell ends at column 0 of row 1, the new-row line.
            Assert.Equal({"lang", "ja", 2, 0, 1}, {CStr(xGrid.Rows(0).Cells(0).Value), CStr(xGrid.Rows(0).Cells(1).Value), xGrid.Rows.Count, xGrid.CurrentCell.ColumnIndex, xGrid.CurrentCell.RowIndex})
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub BlankRowPasteAndInsertWorkOnATagWithNoAttributes()
        Dim xForm As FormMarkupMain = Open(Doc)
        Try
            Dim xP As TreeNode = Find(xForm.TreeView1.Nodes, "p")
            Show(xForm, xP)
            Dim xGrid As DataGridView = xForm.grdMarkupProperty
            ' On a tag with no attributes, InsertSpace at row 0 adds a blank row above the new-row
            ' line, giving two rows.
            xForm.App.PropertyClass.CreateRowHeaderMenu(Nothing, -1, 0)
            Item(xGrid.ContextMenuStrip.Items, "InsertSpace").PerformClick()
            Assert.Empty(Messages)
            ' The blank row plus the new-row line.
            Assert.Equal(2, xGrid.Rows.Count)
            ' Paste and insert from the new-row line.
            Clipboard.SetText("style=""color:red""")
            For Each xTag As String In {"Paste", "Insert"}
                ' Rows.Count - 1 is always the new-row line. Paste there adds the clipboard row,
                ' and Insert then puts another copy above the line, which has moved down one.
                xForm.App.PropertyClass.CreateRowHeaderMenu(Nothing, -1, xGrid.Rows.Count - 1)
                Item(xGrid.ContextMenuStrip.Items, xTag).PerformClick()
            Next
            ' The blank row stays first, followed by the pasted row and then the inserted row.
            Assert.Equal({"", "style", "style"}, {CStr(xGrid.Rows(0).Cells(0).Value), CStr(xGrid.Rows(1).Cells(0).Value), CStr(xGrid.Rows(2).Cells(0).Value)})
        Finally
            Discard(xForm)
        End Try
    End Sub

End Class
