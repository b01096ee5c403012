Imports System.IO
Imports System.Text

''' <summary>
''' CSS documents: the node menu's checked-only and check/expand/move items, the property grid's
''' row and cell menus with the colour picker, an image dropped on the grid, and Save as.
''' </summary>
Public Class CssCommandTests
    Implements IDisposable

    ''' <summary>
    ''' The default sheet gives the top node three children captioned a, b and c, with the
    ''' descendant rule "c d" shown as d under c; the node-menu tests rely on this shape through
    ''' Nodes(2).Nodes(0).
    ''' </summary>
    Private Const cSheet As String =
        "a { color:red; }" & vbLf &
        "b { margin:0; }" & vbLf &
        "c d { top:1px; }" & vbLf

    ''' <summary>
    ''' Each test instance gets its own folder, so sheet.css and the saved or dropped files of one
    ''' test never meet another's.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "mt-csscmd-" & Guid.NewGuid().ToString("N"))
    Private mForm As FormMarkupMain
    ''' <summary>
    ''' Started only by the tests that open a colour or file dialog; until then mDialogTimer_Tick
    ''' never runs.
    ''' </summary>
    Private WithEvents mDialogTimer As New Timer With {.Interval = 50}
    Private mAnswer As String          ' a path for a file dialog, "#RRGGBB" for the colour dialog

    Public Sub New()
        Directory.CreateDirectory(mFolder)
    End Sub

    ''' <summary>
    ''' Runs after each test, so the next test starts without a window, databases or recorded
    ''' messages.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing the timer stops it, so it cannot answer a form while the window closes.
        mDialogTimer.Dispose()
        If mForm IsNot Nothing Then
            ' With UpdateFlag False the close does not ask whether to save, as in
            ' AppHarness.Discard.
            mForm.App.Undo.UpdateFlag = False
            mForm.Close()
        End If
        ' Dropped here as well, so the next StartMainWindow opens the databases anew.
        gSqlLib = Nothing
        gSqlWork = Nothing
        Messages.Clear()
    End Sub

    ''' <summary>
    ''' Opens the sheet as the command line does.
    ''' </summary>
    Private Function OpenSheet(Optional vText As String = cSheet) As FormMarkupMain
        ' The sheet is rewritten on every call, so each test opens exactly the text it passes.
        Dim xPath As String = Path.Combine(mFolder, "sheet.css")
        File.WriteAllText(xPath, vText)
        mForm = StartMainWindow()
        ' Cleared after the start, so the assertions that Messages is empty only count boxes
        ' raised by the opened sheet and the test's own clicks.
        Messages.Clear()
        ' OpenFile is not public, so it is found and called through reflection with the path as
        ' its only argument.
        mForm.GetType().GetMethod("OpenFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mForm, {xPath})
        Return mForm
    End Function

    Private Function Top() As TreeNode
        ' The first root is the document's top node; its children are the selectors.
        Return mForm.TreeView1.Nodes(0)
    End Function

    Private Shared Function Captions(vNodes As TreeNodeCollection) As String
        ' Trimmed captions joined by "|"; the default sheet gives "a|b|c".
        Return String.Join("|", vNodes.Cast(Of TreeNode).Select(Function(n) n.Text.Trim()))
    End Function

    ''' <summary>
    ''' Selects the node and lets the form's timers show its panel, as they do before a user's next click.
    ''' </summary>
    Private Sub Choose(vNode As TreeNode)
        mForm.TreeView1.SelectedNode = vNode
        ' The panel is shown by calling SaveAndShowNodeAndPanel directly, since setting
        ' SelectedNode from code alone does not stand for the user's click.
        mForm.SaveAndShowNodeAndPanel(vNode)
        ' About 15 passes of 20 ms each, so timer ticks queued by the selection run before the
        ' test goes on.
        Dim xEnd As Date = Now.AddMilliseconds(300)
        Do While Now < xEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Clicks the item with this Tag in the node's context menu, as a right click builds it.
    ''' </summary>
    Private Sub ClickMenu(vNode As TreeNode, vTag As String)
        ' The node is chosen first, so the menu is built for the selected node as after a real
        ' right click.
        Choose(vNode)
        mForm.App.CreateContextMenu(vNode)
        Dim xItem As ToolStripMenuItem = Item(mForm.App.ContextMenu.ContextMenuStrip.Items, vTag)
        ' A missing tag fails here with a clear assertion instead of a null reference on the
        ' click.
        Assert.NotNull(xItem)
        xItem.PerformClick()
    End Sub

    Private Function Grid() As DataGridView
        Return mForm.grdCssProperty
    End Function

    ''' <summary>
    ''' Right-clicks row vRow's header (vCell &lt; 0), or clicks cell (vCell, vRow) and then
    ''' right-clicks it, and clicks vTag.
    ''' </summary>
    Private Sub ClickGridMenu(vCell As Integer, vRow As Integer, vTag As String)
        If vCell < 0 Then
            ' The sender is Nothing, since no mouse event exists; only the row index matters for a
            ' header.
            mForm.App.PropertyClass.CreateRowHeaderMenu(Nothing, 0, vRow)
        Else
            ' The cell is made current before its menu is built, as a left click would do.
            Grid().CurrentCell = Grid()(vCell, vRow)
            mForm.App.PropertyClass.CreateCellMenu(Nothing, vCell, vRow)
        End If
        Dim xItem As ToolStripMenuItem = Item(Grid().ContextMenuStrip.Items, vTag)
        Assert.NotNull(xItem)
        xItem.PerformClick()
    End Sub

    Private Function Rows() As String
        Return String.Join("|", Grid().Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(0).Value & ":" & r.Cells(1).Value & If(CBool(If(r.Cells(2).Value, False)), "*", "")))
    End Function

    ''' <summary>
    ''' Answers the colour dialog with mAnswer's colour, and a file dialog with mAnswer's path.
    ''' </summary>
    Private Sub mDialogTimer_Tick(sender As Object, e As EventArgs) Handles mDialogTimer.Tick
        For Each xForm As Form In Application.OpenForms
            ' Answers are given only while mAnswer is set; the main window itself is never
            ' touched.
            If xForm Is mForm OrElse mAnswer Is Nothing Then Continue For
            ' The dialog object behind a shown form is read from its non-public field "owner"; a
            ' form without that field yields Nothing and falls through to the file-dialog search.
            Dim xOwner = xForm.GetType().GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim xDialog As Object = If(xOwner Is Nothing, Nothing, xOwner.GetValue(xForm))
            If TypeOf xDialog Is ColorDialog Then
                CType(xDialog, ColorDialog).Color = ColorTranslator.FromHtml(mAnswer)
                ' Cleared before closing, so the next tick cannot answer the same or a later
                ' dialog with a stale value.
                mAnswer = Nothing
                xForm.DialogResult = DialogResult.OK
                Exit For
            End If
            ' A file dialog is recognised by an editable combo box together with a Save button;
            ' only Save is looked for, so Open dialogs are left alone here.
            Dim xCombo = FindControls(xForm).OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
            Dim xButton = FindControls(xForm).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
            If xCombo IsNot Nothing AndAlso xButton IsNot Nothing Then
                xCombo.Text = mAnswer
                mAnswer = Nothing
                xButton.PerformClick()
                Exit For
            End If
        Next
    End Sub

    Private Shared Iterator Function FindControls(vParent As Control) As IEnumerable(Of Control)
        ' Depth-first: each control is yielded before its children.
        For Each xControl As Control In vParent.Controls
            Yield xControl
            For Each xChild In FindControls(xControl)
                Yield xChild
            Next
        Next
    End Function

    ' ---- node menu ----

    <Fact>
    Public Sub CopyCutDeleteOnlyChecked()
        OpenSheet()
        ' b and d are checked; a, c and the top node are not.
        Top().Nodes(1).Checked = True
        Top().Nodes(2).Nodes(0).Checked = True
        ' Copy-only-checked from a still copies b and d, the checked nodes at any depth, but not
        ' the unchecked a.
        ClickMenu(Top().Nodes(0), "ParentCopyOnlyChecked")
        Dim xCopied As String = Clipboard.GetText().Replace(vbCr, "")
        Assert.Contains("b{", xCopied)
        Assert.Contains("d{", xCopied)
        Assert.DoesNotContain("a{", xCopied)
        ' Cut on c removes only its checked child d; c itself and the checked b stay.
        ClickMenu(Top().Nodes(2), "CutOnlyChecked")
        Assert.Equal("a|b|c", Captions(Top().Nodes))
        Assert.Equal(0, Top().Nodes(2).Nodes.Count)
        Assert.Contains("d{", Clipboard.GetText())
        ' Delete from the top then removes b, the only checked node left.
        ClickMenu(Top(), "DeleteOnlyChecked")
        Assert.Equal("a|c", Captions(Top().Nodes))
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub ChecksExpandCollapseAndDown()
        OpenSheet("a { color:red; }" & vbLf & "b { margin:0; }" & vbLf & "c d { top:1px; }" & vbLf & "e { top:0; }" & vbLf)
        ClickMenu(Top().Nodes(2), "AllCheck")
        Assert.True(Top().Nodes(2).Checked AndAlso Top().Nodes(2).Nodes(0).Checked)
        ' After this click a, b and c are checked and e is not.
        ClickMenu(Top().Nodes(0), "NextAllCheck")
        Assert.Equal({True, True, True, False}, Top().Nodes.Cast(Of TreeNode).Select(Function(n) n.Checked).ToArray())
        ClickMenu(Top(), "AllUnCheck")
        Assert.False(Top().Nodes.Cast(Of TreeNode).Any(Function(n) n.Checked OrElse n.Nodes.Cast(Of TreeNode).Any(Function(m) m.Checked)))
        ClickMenu(Top(), "Collapse")
        Assert.False(Top().IsExpanded OrElse Top().Nodes(2).IsExpanded)
        ClickMenu(Top(), "Expand")
        Assert.True(Top().IsExpanded AndAlso Top().Nodes(2).IsExpanded)
        ' Down moves a one place, below b.
        ClickMenu(Top().Nodes(0), "Down")
        Assert.Equal("b|a|c|e", Captions(Top().Nodes))
        Assert.Empty(Messages)
    End Sub

    ' ---- property grid ----

    <Fact>
    Public Sub RowMenuCutCopyPasteInsertBlankDelete()
        OpenSheet("a { color:red; margin:0; /* top:1px; */ }" & vbLf)
        Choose(Top().Nodes(0))
        Assert.Equal("color:red|margin:0|top:1px*", Rows())
        ' Row 2 is the commented property, so the copied text keeps its comment marks.
        ClickGridMenu(-1, 2, "Copy")
        Assert.Equal("/* top:1px; */", Clipboard.GetText().Trim())
        ' Insert puts the clipboard's row before row 0, making four rows.
        ClickGridMenu(-1, 0, "Insert")
        Assert.Equal("top:1px*|color:red|margin:0|top:1px*", Rows())
        ClickGridMenu(-1, 0, "Cut")
        Assert.Equal("color:red|margin:0|top:1px*", Rows())
        ' Paste replaces row 1 (margin:0) with the row cut just before, the commented top:1px.
        ClickGridMenu(-1, 1, "Paste")
        Assert.Equal("color:red|top:1px*|top:1px*", Rows())
        ' InsertSpace adds an empty row, shown as ":".
        ClickGridMenu(-1, 1, "InsertSpace")
        Assert.Equal("color:red|:|top:1px*|top:1px*", Rows())
        ClickGridMenu(-1, 3, "Delete")
        Assert.Equal("color:red|:|top:1px*", Rows())
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub RowMenuPasteAndInsertOnASelectorWithNoProperties()
        OpenSheet("a { }" & vbLf)
        Choose(Top().Nodes(0))
        Clipboard.SetText("color:red;")
        ' Row 0 is the grid's new row, the only row of an empty selector; Paste there adds the
        ' clipboard's property.
        ClickGridMenu(-1, 0, "Paste")
        ' Row 1 is again the new row; Insert before it appends a second copy.
        ClickGridMenu(-1, 1, "Insert")
        Assert.Equal("color:red|color:red", Rows())
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub CellMenuAndColourPicker()
        OpenSheet("a { color:red; border:1px solid #FF0000; }" & vbLf)
        Choose(Top().Nodes(0))
        ' CellCut empties the value cell and puts its text on the clipboard.
        ClickGridMenu(1, 0, "CellCut")
        Assert.Equal("red", Clipboard.GetText().Trim())
        Assert.Equal("color:|border:1px solid #FF0000", Rows())
        ClickGridMenu(1, 0, "CellPaste")
        Assert.Equal("color:red|border:1px solid #FF0000", Rows())
        ClickGridMenu(0, 1, "CellCopy")
        ' The name border copied from row 1 replaces color in row 0.
        ClickGridMenu(0, 0, "CellPaste")
        ClickGridMenu(1, 0, "CellDelete")
        Assert.Equal("border:|border:1px solid #FF0000", Rows())
        ' The colour picker replaces a #RRGGBB, or appends one to a cell without.
        mAnswer = "#00FF00"
        ' The timer stays running for both picks; each pick only needs mAnswer set again.
        mDialogTimer.Start()
        ClickGridMenu(1, 1, "ColorPicker")
        Assert.Equal("border:|border:1px solid #00FF00", Rows())
        ' A second pick starts from the custom colours kept from the first.
        mAnswer = "#123456"
        ClickGridMenu(1, 0, "ColorPicker")
        Assert.Equal("border:#123456|border:1px solid #00FF00", Rows())
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub DroppedImageAddsBackgroundUrl()
        OpenSheet()
        Directory.CreateDirectory(Path.Combine(mFolder, "img"))
        Dim xImage As String = Path.Combine(mFolder, "img", "bg.png")
        Using xBitmap As New Bitmap(2, 2)
            xBitmap.Save(xImage, Imaging.ImageFormat.Png)
        End Using
        Choose(Top().Nodes(0))
        Dim xData As New DataObject(DataFormats.FileDrop, New String() {xImage})
        mForm.App.PropertyClass.DragDrop(Grid(), New DragEventArgs(xData, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        ' The url is relative to the sheet's folder and uses "/", and no-repeat is added.
        Assert.Equal("color:red|background:url(img/bg.png) no-repeat", Rows())
        ' Only .jpg, .gif and .png are taken.
        mForm.App.PropertyClass.DragDrop(Grid(), New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {Path.Combine(mFolder, "sheet.css")}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        ' The count leaves out the new row, so still two properties after the .css drop.
        Assert.Equal(2, Grid().Rows.Count - 1)
        ' A "+" in the file name stays a "+".
        Dim xPlus As String = Path.Combine(mFolder, "img", "a+b.png")
        File.Copy(xImage, xPlus)
        mForm.App.PropertyClass.DragDrop(Grid(), New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {xPlus}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.Equal("color:red|background:url(img/bg.png) no-repeat|background:url(img/a+b.png) no-repeat", Rows())
        Assert.Empty(Messages)
    End Sub

    ' ---- save as ----

    <Fact>
    Public Sub SaveAsSjisAndUtf8()
        OpenSheet("a { content:""日本""; }" & vbLf)
        ' One running timer answers both Save as dialogs, since mAnswer is set before each click.
        mDialogTimer.Start()
        Dim xSjis As String = Path.Combine(mFolder, "sjis.css")
        mAnswer = xSjis
        mForm.mnuFileSaveAsSJIS.PerformClick()
        ' Saving rewrites the rule in the program's layout, with four-space indents and the brace
        ' on its own line.
        Dim xExpected As String = "a{" & vbLf & "    content:""日本"";" & vbLf & "}"
        Assert.Contains(xExpected, File.ReadAllText(xSjis, Encoding.GetEncoding("Shift_JIS")).Replace(vbCr, ""))
        Assert.Equal(xSjis, mForm.App.OpenFilePath)
        Assert.Equal("Shift_JIS", mForm.lblEncoding.Text)
        Dim xUtf8 As String = Path.Combine(mFolder, "utf8.css")
        mAnswer = xUtf8
        mForm.mnuFileSaveAsUTF8.PerformClick()
        Dim xBytes As Byte() = File.ReadAllBytes(xUtf8)
        ' A first byte other than EF shows the UTF-8 file was written without a BOM.
        Assert.NotEqual(&HEF, xBytes(0))
        Assert.Contains(xExpected, Encoding.UTF8.GetString(xBytes).Replace(vbCr, ""))
        Assert.Equal("UTF-8 BOM無", mForm.lblEncoding.Text)
        ' After the second save the file list holds the UTF-8 path and not the Shift_JIS one.
        Assert.True(gFileList.ExistsFile(xUtf8))
        Assert.False(gFileList.ExistsFile(xSjis))
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub CommentedPropertyShowsItsTick()
        OpenSheet("a { color:red; /* width:10px; */ }" & vbLf)
        Choose(Top().Nodes(0))
        ' The check-box cell holds a Boolean, which is what Mono paints as ticked.
        Assert.Equal(Of Object)(True, Grid()(2, 1).Value)
        Assert.Empty(Messages)
    End Sub

End Class
