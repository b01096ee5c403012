Imports System.IO

''' <summary>
''' The markup jobs MarkupEditTests leaves out: the attribute grid's multi-line edit, colour picker
''' and row Cut, Enter/Tab in the grid, node drags inside one window, and the empty-element box,
''' each through the program's own menus and handlers on a document opened from a file.
''' </summary>
Public Class MarkupCommandTests

    Private Const Doc As String = "<html><body><div id=""main"" class=""c1"" style=""color:#112233"" title=""border:#abcdef""><p>Hello</p><br><img src=""a.png""><!--note --></div><ul><li>one</li></ul></body></html>"

    Private Shared Function Open() As FormMarkupMain
        Messages.Clear()
        Dim xForm As FormMarkupMain = StartMainWindow()
        Dim xPath As String = Path.Combine(Path.GetTempPath(), "mt-cmd-" & Guid.NewGuid().ToString("N") & ".html")
        File.WriteAllText(xPath, Doc)
        Assert.True(xForm.LoadSource(xPath))
        xForm.TreeView1.ExpandAll()
        Return xForm
    End Function


    Private Shared Function Find(vNodes As TreeNodeCollection, vText As String) As TreeNode
        For Each xNode As TreeNode In vNodes
            If xNode.Text.Trim() = vText Then Return xNode
            Dim xFound As TreeNode = Find(xNode.Nodes, vText)
            If xFound IsNot Nothing Then Return xFound
        Next
        Return Nothing
    End Function

    Private Shared Function Source(vForm As FormMarkupMain) As String
        Return vForm.App.CopySource(vForm.App.TreeCtrl.GetNode("Top"), AppBaseApplicationClass.enumSaveFileCheckMode.None).Replace(vbCrLf, vbLf).Replace(vbLf, "").Replace(" ", "")
    End Function

    Private Shared Function ShowDiv(vForm As FormMarkupMain) As DataGridView
        Dim xDiv As TreeNode = Find(vForm.TreeView1.Nodes, "div")
        ' Selecting shows the panel from a timer, as a click does.
        vForm.TreeView1.SelectedNode = xDiv
        Wait()
        Return vForm.grdMarkupProperty
    End Function

    Private Shared Sub Raise(vControl As Control, vMethod As String, vArgs As EventArgs)
        Dim xType As Type = vControl.GetType()
        Dim xMethod As Reflection.MethodInfo = Nothing
        While xMethod Is Nothing
            xMethod = xType.GetMethod(vMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {vArgs.GetType()}, Nothing)
            xType = xType.BaseType
        End While
        xMethod.Invoke(vControl, {vArgs})
    End Sub

    ' Answers the next colour dialog with the button of that text.
    Private Shared Sub AnswerColorDialog(vButton As String)
        Dim xTimer As New Timer With {.Interval = 100}
        AddHandler xTimer.Tick,
            Sub()
                For Each xForm As Form In Application.OpenForms
                    If xForm.Visible AndAlso xForm.GetType().Name.Contains("DialogForm") Then
                        For Each xControl As Control In xForm.Controls
                            If TypeOf xControl Is Button AndAlso xControl.Text = vButton Then
                                xTimer.Stop()
                                CType(xControl, Button).PerformClick()
                                Return
                            End If
                        Next
                    End If
                Next
            End Sub
        xTimer.Start()
    End Sub

    <Fact>
    Public Sub CellMenuMultiLineEditTakesNewLines()
        Dim xForm As FormMarkupMain = Open()
        Try
            Dim xGrid As DataGridView = ShowDiv(xForm)
            xForm.App.PropertyClass.CreateCellMenu(Nothing, 1, 2)
            Item(xGrid.ContextMenuStrip.Items, "MultiLine").PerformClick()
            Assert.True(xGrid.IsCurrentCellInEditMode)
            Dim xBox As TextBox = CType(xGrid.EditingControl, TextBox)
            Assert.True(xBox.Multiline AndAlso xBox.AcceptsReturn)
            Assert.Empty(Messages)
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub CellMenuColourPickerReplacesCodesAndCancelKeepsThem()
        Dim xForm As FormMarkupMain = Open()
        Try
            Dim xGrid As DataGridView = ShowDiv(xForm)
            ' The dialog starts from the clicked cell's colour; OK writes it back as #RRGGBB.
            xGrid.CurrentCell = xGrid.Item(1, 3)
            xForm.App.PropertyClass.CreateCellMenu(Nothing, 1, 3)
            AnswerColorDialog("OK")
            Item(xGrid.ContextMenuStrip.Items, "ColorPicker").PerformClick()
            Assert.Equal("border:#ABCDEF", CStr(xGrid.Item(1, 3).Value))
            ' Opened again, with the custom colours the first one stored; Cancel changes nothing.
            xGrid.CurrentCell = xGrid.Item(1, 2)
            xForm.App.PropertyClass.CreateCellMenu(Nothing, 1, 2)
            AnswerColorDialog("Cancel")
            Item(xGrid.ContextMenuStrip.Items, "ColorPicker").PerformClick()
            Assert.Empty(Messages)
            Assert.Equal("color:#112233", CStr(xGrid.Item(1, 2).Value))
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub RowMenuCutCopiesAndRemovesTheRow()
        Dim xForm As FormMarkupMain = Open()
        Try
            Dim xGrid As DataGridView = ShowDiv(xForm)
            xForm.App.PropertyClass.CreateRowHeaderMenu(Nothing, -1, 1)
            Item(xGrid.ContextMenuStrip.Items, "Cut").PerformClick()
            Assert.Equal("class=""c1""", Clipboard.GetText().Trim())
            Assert.Equal({"id", "style", "title"}, {CStr(xGrid.Item(0, 0).Value), CStr(xGrid.Item(0, 1).Value), CStr(xGrid.Item(0, 2).Value)})
            Assert.Empty(Messages)
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub EnterBeginsTheEditAndTabMovesOn()
        Dim xForm As FormMarkupMain = Open()
        Try
            Dim xGrid As DataGridView = ShowDiv(xForm)
            xGrid.Focus()
            xGrid.CurrentCell = xGrid.Item(0, 1)
            Raise(xGrid, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.True(xGrid.IsCurrentCellInEditMode)
            Assert.Equal(New Point(0, 1), xGrid.CurrentCellAddress)
            ' Tab in the name goes to the value; Tab in the value goes to the next row's name.
            Raise(xGrid.EditingControl, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Tab))
            Assert.Equal(New Point(1, 1), xGrid.CurrentCellAddress)
            xGrid.BeginEdit(True)
            Raise(xGrid.EditingControl, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Enter))
            Assert.Equal(New Point(0, 2), xGrid.CurrentCellAddress)
            Assert.Empty(Messages)
        Finally
            Discard(xForm)
        End Try
    End Sub

    ' Drags vNode onto vTarget as the mouse does: ItemDrag starts DoDragDrop, and while its loop
    ' (Mono's X11 drag) runs, a call posted to the window raises DragOver and DragDrop over the
    ' target and ends the loop as a drop with the effect DragOver chose. vKeyState: 8 Ctrl, 5 Shift.
    Private Shared Sub DragNode(vForm As FormMarkupMain, vNode As TreeNode, vTarget As TreeNode, vKeyState As Integer)
        Dim xDrop As Action =
            Sub()
                Dim xFlags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                Dim xDnd As Object = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Dnd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
                ' The data DoDragDrop was given.
                Dim xData As IDataObject = CType(xDnd.GetType().GetField("data", xFlags).GetValue(xDnd), IDataObject)
                Dim xAt As Point = vForm.TreeView1.PointToScreen(New Point(vTarget.Bounds.X + 2, vTarget.Bounds.Y + 2))
                Dim xArgs As New DragEventArgs(xData, vKeyState, xAt.X, xAt.Y, DragDropEffects.All, DragDropEffects.None)
                Try
                    Raise(vForm.TreeView1, "OnDragOver", xArgs)
                    ' The pointer rests on the target a moment, so the window shows that node.
                    For i As Integer = 1 To 5
                        Threading.Thread.Sleep(30)
                        Application.DoEvents()
                    Next
                    If xArgs.Effect <> DragDropEffects.None Then
                        Raise(vForm.TreeView1, "OnDragDrop", xArgs)
                    End If
                Finally
                    xDnd.GetType().GetField("drag_event", xFlags).SetValue(xDnd, xArgs)
                    xDnd.GetType().GetField("dropped", xFlags).SetValue(xDnd, xArgs.Effect <> DragDropEffects.None)
                    xDnd.GetType().GetField("tracking", xFlags).SetValue(xDnd, False)
                End Try
            End Sub
        Threading.ThreadPool.QueueUserWorkItem(
            Sub()
                Threading.Thread.Sleep(100)
                vForm.BeginInvoke(xDrop)
            End Sub)
        ' The mouse button goes down on the node first, which selects it.
        vForm.TreeView1.SelectedNode = vNode
        vForm.SaveAndShowNodeAndPanel(vNode)
        Raise(vForm.TreeView1, "OnItemDrag", New ItemDragEventArgs(MouseButtons.Left, vNode))
        Application.DoEvents()
    End Sub

    Private Shared Sub Undo(vForm As FormMarkupMain)
        vForm.TreeView1.Focus()
        vForm.mnuUndo.PerformClick()
    End Sub

    <Fact>
    Public Sub DragMovesCtrlDragCopiesAndEachIsUndoneAlone()
        Dim xForm As FormMarkupMain = Open()
        Try
            Dim xOriginal As String = Source(xForm)
            DragNode(xForm, Find(xForm.TreeView1.Nodes, "note"), Find(xForm.TreeView1.Nodes, "p"), 0)
            Dim xMoved As String = Source(xForm)
            Assert.Contains("<divid=""main""class=""c1""style=""color:#112233""title=""border:#abcdef""><!--note--><p>", xMoved)
            Assert.Contains("<imgsrc=""a.png""/></div><ul>", xMoved)
            DragNode(xForm, Find(xForm.TreeView1.Nodes, "img"), Find(xForm.TreeView1.Nodes, "ul"), 8)
            Assert.Contains("<imgsrc=""a.png""/></div><imgsrc=""a.png""/><ul>", Source(xForm))
            Assert.Empty(Messages)
            Undo(xForm)
            Assert.Equal(xMoved, Source(xForm))
            Undo(xForm)
            Assert.Equal(xOriginal, Source(xForm))
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub ShiftDragPastesInsideButNotIntoAnEmptyElementOrItself()
        Dim xForm As FormMarkupMain = Open()
        Try
            DragNode(xForm, Find(xForm.TreeView1.Nodes, "note"), Find(xForm.TreeView1.Nodes, "p"), 5)
            Assert.Contains("<p>Hello<!--note--></p>", Source(xForm))
            Dim xBefore As String = Source(xForm)
            DragNode(xForm, Find(xForm.TreeView1.Nodes, "img"), Find(xForm.TreeView1.Nodes, "br"), 5)
            DragNode(xForm, Find(xForm.TreeView1.Nodes, "div"), Find(xForm.TreeView1.Nodes, "p"), 0)
            Assert.Equal(xBefore, Source(xForm))
            Assert.Empty(Messages)
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub EmptyElementIsMarkedAndTakesNothingInside()
        Dim xForm As FormMarkupMain = Open()
        Try
            Dim xBr As TreeNode = Find(xForm.TreeView1.Nodes, "br")
            xForm.TreeView1.SelectedNode = xBr
            xForm.SaveAndShowNodeAndPanel(xBr)
            Assert.True(xForm.chkEmptyElement.Checked)
            xForm.App.CreateContextMenu(xBr)
            Assert.False(Item(xForm.App.ContextMenu.ContextMenuStrip.Items, "Insert").Available)
            Assert.False(Item(xForm.App.ContextMenu.ContextMenuStrip.Items, "Paste").Available)
            ' A node with children can't be renamed to an empty element.
            Dim xP As TreeNode = Find(xForm.TreeView1.Nodes, "p")
            xForm.TreeView1.SelectedNode = xP
            xForm.SaveAndShowNodeAndPanel(xP)
            xForm.txtTag.Text = "hr"
            Assert.Equal("", xForm.txtTag.Text)
            Assert.Contains("子ノードが存在するため空要素には変更できません。" & Environment.NewLine & "子ノードを削除してから変更してください。", Messages)
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub NewWindowTakesKeyboardCommandsAtOnce()
        Messages.Clear()
        Dim xForm As FormMarkupMain = StartMainWindow()
        Try
            Dim xTop As TreeNode = xForm.TreeView1.Nodes(0)
            Assert.Same(xTop, xForm.TreeView1.SelectedNode)
            ' Shift+Ctrl+I inserts a tag inside the selected node, once the timer has shown its panel.
            Wait()
            Press(xForm.TreeView1, Keys.Shift Or Keys.Control Or Keys.I)
            Assert.Empty(Messages)
            Assert.Equal("NewTag", xTop.Nodes(0).Text.Trim())
        Finally
            Discard(xForm)
        End Try
    End Sub

    <Fact>
    Public Sub ContextMenuShortcutKeysActOnlyInTheirOwnControl()
        Dim xForm As FormMarkupMain = Open()
        Try
            Dim xGrid As DataGridView = ShowDiv(xForm)
            Dim xCount As Integer = xForm.TreeView1.GetNodeCount(True)
            ' Ctrl+A, Ctrl+C and Ctrl+V in the Tag box are the box's own.
            For Each xKeys As Keys In {Keys.Control Or Keys.A, Keys.Control Or Keys.C, Keys.Control Or Keys.V}
                Assert.False(Press(xForm.txtTag, xKeys))
            Next
            Assert.False(xForm.TreeView1.Nodes(0).Checked)
            ' A row selected by its header: Ctrl+C copies the attribute, not the node.
            xForm.App.PropertyClass.CreateRowHeaderMenu(Nothing, -1, 0)
            Assert.True(Press(xGrid, Keys.Control Or Keys.C))
            Assert.Equal("id=""main""", Clipboard.GetText().Trim())
            ' The key's release leaves the cell out of edit mode, so a Ctrl+V that follows is the menu's too.
            Dim xUp As Message = Message.Create(xGrid.Handle, &H101, New IntPtr(Keys.C), IntPtr.Zero)
            GetType(Control).GetMethod("ProcessKeyEventArgs", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(xGrid, {xUp})
            Assert.False(xGrid.IsCurrentCellInEditMode)
            ' In the tree, Ctrl+C and Ctrl+V copy and paste the node.
            Assert.True(Press(xForm.TreeView1, Keys.Control Or Keys.C))
            Assert.True(Press(xForm.TreeView1, Keys.Control Or Keys.V))
            Assert.Equal(xCount + Find(xForm.TreeView1.Nodes, "div").GetNodeCount(True) + 1, xForm.TreeView1.GetNodeCount(True))
            Assert.Empty(Messages)
        Finally
            Discard(xForm)
        End Try
    End Sub

End Class
