''' <summary>
''' CSS documents from the main window: open into the selector tree, the selector panel, the
''' node menu, undo and save.
''' </summary>
Public Class CssDocumentTests

    Private Const cSheet As String =
        "/* head */" & vbLf &
        "@import url(""x.css"");" & vbLf &
        "a b, a c { color:red; margin:0; }" & vbLf &
        "div > p { padding:1px; /* border:0; */ }" & vbLf &
        "h1 ~ h3 { top:2px; }" & vbLf &
        "/*hack-start*/" & vbLf & "odd {{{" & vbLf & "/*hack-end*/" & vbLf

    ''' <summary>
    ''' The GUID in "N" format gives each call its own temp file name, so tests never open each
    ''' other's sheets.
    ''' </summary>
    Private Shared Function WriteSheet(vText As String) As String
        Dim xPath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "mt-css-" & Guid.NewGuid().ToString("N") & ".css")
        System.IO.File.WriteAllText(xPath, vText)
        Return xPath
    End Function

    ''' <summary>
    ''' Opens the file as the command line and the open dialog do.
    ''' </summary>
    Private Shared Function OpenSheet(vText As String) As FormMarkupMain
        Dim xForm As FormMarkupMain = StartMainWindow()
        ' Cleared after the window starts, so the assertions only see messages raised by this
        ' open.
        Messages.Clear()
        ' OpenFile is not public, so it is called through reflection with the path of the freshly
        ' written sheet.
        xForm.GetType().GetMethod("OpenFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(xForm, {WriteSheet(vText)})
        Return xForm
    End Function

    Private Shared Function Top(vForm As FormMarkupMain) As TreeNode
        ' The first root node is the document; its children are the sheet's top-level rules and
        ' comments.
        Return vForm.TreeView1.Nodes(0)
    End Function

    Private Shared Function Captions(vNodes As TreeNodeCollection) As String
        ' Joins only the direct children, trimmed. For "a b, a c", the node "a" has one child
        ' whose caption is "b,c", so the result is "b,c".
        Return String.Join("|", vNodes.Cast(Of TreeNode).Select(Function(n) n.Text.Trim()))
    End Function

    Private Shared Sub Choose(vForm As FormMarkupMain, vNode As TreeNode)
        ' The panel is filled at once through SaveAndShowNodeAndPanel, without waiting for the
        ' timer that follows the selection.
        vForm.TreeView1.SelectedNode = vNode
        vForm.SaveAndShowNodeAndPanel(vNode)
    End Sub

    ''' <summary>
    ''' Clicks the item with this Tag in the node's context menu, as a right click builds it.
    ''' </summary>
    Private Shared Sub ClickMenu(vForm As FormMarkupMain, vNode As TreeNode, vTag As String)
        ' Selecting the node first makes the menu built below belong to it.
        Choose(vForm, vNode)
        vForm.App.CreateContextMenu(vNode)
        Dim xItem As ToolStripMenuItem = Item(vForm.App.ContextMenu.ContextMenuStrip.Items, vTag)
        ' A missing tag fails here, rather than as a null reference on the click.
        Assert.NotNull(xItem)
        xItem.PerformClick()
    End Sub

    ''' <summary>
    ''' Saves with the first-overwrite question off, as a user who turned it off.
    ''' </summary>
    ''' <summary>
    ''' 元に戻す; the captions follow from the panel on the form's timer.
    ''' </summary>
    Private Shared Sub Undo(vForm As FormMarkupMain)
        ' The loop always pumps messages for a full second in 20 ms steps, so the timer that
        ' rewrites the captions has run before the caller asserts.
        vForm.App.DoUndo()
        Dim xEnd As Date = Now.AddSeconds(1)
        Do While Now < xEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private Shared Function SaveText(vForm As FormMarkupMain) As String
        ' The first-overwrite setting is turned off for the save and then put back to its old
        ' value, so no question needs an answer.
        With gConfig.Thread("Home").Thread("HomeType").Thread("chkFirstSaveCheck")
            Dim xOld As String = .DataValue("Checked")
            .AddData("False", "Checked")
            vForm.FileSave()
            .AddData(xOld, "Checked")
        End With
        ' Carriage returns are dropped, so the assertions can use LF whatever newline the save
        ' wrote.
        Return System.IO.File.ReadAllText(vForm.App.OpenFilePath).Replace(vbCr, "")
    End Function

    <Fact>
    Public Sub OpenBuildsSelectorTreeAndPanel()
        Dim xForm As FormMarkupMain = OpenSheet(cSheet)
        Try
            Assert.Empty(Messages)
            ' Comment markers are stripped from "head". The "a" of "a b, a c" becomes a parent
            ' node. "h1 ~ h3" loses its spaces. The hack region's lines are joined into one
            ' caption.
            Assert.Equal("head|@import url(""x.css"");|a|div|h1~h3|/*hack-start*/odd {{{/*hack-end*/", Captions(Top(xForm).Nodes))
            Assert.Equal("b,c", Captions(Top(xForm).Nodes(2).Nodes))
            Dim xP As TreeNode = Top(xForm).Nodes(3).Nodes(0)
            Assert.Equal("p", xP.Text)
            Choose(xForm, xP)
            ' The ">" between div and p shows up as the child-selector box being checked on p.
            Assert.True(xForm.chkChildSelector.Checked)
            Choose(xForm, Top(xForm).Nodes(2).Nodes(0))
            Assert.Equal("b,c", xForm.txtSelector.Text)
            Assert.False(xForm.chkChildSelector.Checked)
            ' Both rows of the grid, and the new-row line.
            Assert.Equal(3, xForm.grdCssProperty.Rows.Count)
            ' Row 0 holds color and row 1 holds margin, in the order the rule declares them.
            Assert.Equal("margin", xForm.grdCssProperty.Rows(1).Cells(0).Value)
        Finally
            xForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MalformedSheetGivesTheParsersMessage()
        Dim xForm As FormMarkupMain = OpenSheet("a { color red; }")
        Try
            ' "color red" has no colon, so the parser's message is expected. The source-type box
            ' stays enabled, as it does for a document that did not open.
            Assert.Contains(Messages, Function(m) m.Contains("プロパティの名前の後ろのコロンがありません。"))
            Assert.True(xForm.ToolStripSourceType.Enabled)
        Finally
            xForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DuplicateSelectorIsRefusedUntilMended()
        Dim xForm As FormMarkupMain = OpenSheet("a { color:red; }" & vbLf & "b { color:blue; }")
        Try
            Choose(xForm, Top(xForm).Nodes(1))
            xForm.txtSelector.Text = "a"
            ' "a" is already the first rule's name, so the box turns pink. Validation fails and
            ' the menu strip is disabled until the name is mended.
            Assert.Equal(Color.LightPink, xForm.txtSelector.BackColor)
            Assert.False(xForm.SelectorValidating())
            Assert.False(xForm.MenuStrip1.Enabled)
            xForm.txtSelector.Text = "em"
            Assert.True(xForm.SelectorValidating())
            Assert.True(xForm.MenuStrip1.Enabled)
            Assert.Equal(SystemColors.Window, xForm.txtSelector.BackColor)
            ' The new name is taken, the old one is free again.
            Choose(xForm, Top(xForm).Nodes(0))
            xForm.txtSelector.Text = "em"
            Assert.False(xForm.SelectorValidating())
            xForm.txtSelector.Text = "b"
            Assert.True(xForm.SelectorValidating())
        Finally
            xForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub InsertCutPasteMoveAndUndo()
        Dim xForm As FormMarkupMain = OpenSheet("a { color:red; }" & vbLf & "b { color:blue; }")
        Try
            ' NextInsert after "a" adds "NewSelector". PrevInsert before "a" then adds
            ' "NewSelector01", because the plain name is taken.
            ClickMenu(xForm, Top(xForm).Nodes(0), "NextInsert")
            ClickMenu(xForm, Top(xForm).Nodes(0), "PrevInsert")
            Assert.Equal("NewSelector01|a|NewSelector|b", Captions(Top(xForm).Nodes))
            ClickMenu(xForm, Top(xForm).Nodes(0), "CommentInsert")
            Assert.Equal("コメント", Captions(Top(xForm).Nodes(0).Nodes))
            ' Node 1 is now "a". Cutting it leaves three top-level nodes.
            ClickMenu(xForm, Top(xForm).Nodes(1), "Cut")
            Assert.Equal("NewSelector01|NewSelector|b", Captions(Top(xForm).Nodes))
            ' Pasting onto "b" makes "a" a child of "b" rather than a sibling.
            ClickMenu(xForm, Top(xForm).Nodes(2), "Paste")
            Assert.Equal("a", Captions(Top(xForm).Nodes(2).Nodes))
            ClickMenu(xForm, Top(xForm).Nodes(2), "Up")
            Assert.Equal("NewSelector01|b|NewSelector", Captions(Top(xForm).Nodes))
            Dim xText As String = SaveText(xForm)
            ' The child "a" under "b" is saved as the descendant selector "b a", indented four
            ' spaces, with its property at eight.
            Assert.Contains(vbLf & "    b a{" & vbLf & "        color:red;" & vbLf & "    }", xText)
            Assert.True(xText.IndexOf("b a{") < xText.IndexOf("NewSelector{"))
            ' The three undos reverse Up, then Paste, then Cut. The save in between adds no undo
            ' step.
            Undo(xForm)
            Assert.Equal("NewSelector01|NewSelector|b", Captions(Top(xForm).Nodes))
            Undo(xForm)
            Assert.Equal(0, Top(xForm).Nodes(2).Nodes.Count)
            Undo(xForm)
            Assert.Equal("NewSelector01|a|NewSelector|b", Captions(Top(xForm).Nodes))
            Assert.Empty(Messages)
        Finally
            xForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SaveWritesSelectorsAsTheOutputSettingsSay()
        Dim xForm As FormMarkupMain = OpenSheet(cSheet)
        Try
            Dim xText As String = SaveText(xForm)
            Assert.StartsWith("/* head */" & vbLf & "@import url(""x.css"");" & vbLf, xText)
            ' The grouped selector is written without the space after the comma and nested under
            ' its "a" parent, so it is indented one level.
            Assert.Contains("    a b,a c{" & vbLf & "        color:red;" & vbLf & "        margin:0;" & vbLf & "    }", xText)
            Assert.Contains("    div > p{" & vbLf & "        padding:1px;" & vbLf & "        /* border:0; */" & vbLf & "    }", xText)
            ' A top-level rule has no indent, and its properties have four spaces.
            Assert.Contains("h1~h3{" & vbLf & "    top:2px;" & vbLf & "}", xText)
            Assert.Contains("/*hack-start*/" & vbLf & "odd {{{" & vbLf & "/*hack-end*/", xText)
            ' Empty selectors are written only while 「プロパティが空の場合はセレクタを出力しない」 is off.
            Assert.Contains("a{" & vbLf & "}", xText)
            ' The empty-selector setting is switched on for one save and then off again. The save
            ' in between drops the empty parent "a" but keeps the group.
            With CType(xForm.App, AppCssApplicationClass).GetWriteSetting().Thread("chkCssDontOutEmptyProperty")
                .AddData("True", "Checked")
                xText = SaveText(xForm)
                .AddData("False", "Checked")
            End With
            Assert.DoesNotContain("a{", xText)
            Assert.Contains("a b,a c{", xText)
            ' With no type-specific setting selected, as the settings dialog leaves the list once
            ' the selected one is deleted, the sheet is still saved.
            xForm.ToolStripWriteSetting.Items.Clear()
            Assert.Contains("a b,a c{", SaveText(xForm))
            Assert.Empty(Messages)
        Finally
            xForm.Close()
        End Try
        ' The end marker ends the excluded text in any case: the rules after it are parsed.
        xForm = OpenSheet("/*hack-start*/" & vbLf & "odd {{{" & vbLf & "/*HACK-END*/" & vbLf & "b { top:0; }" & vbLf)
        Try
            Dim xText As String = SaveText(xForm)
            Assert.Contains("odd {{{" & vbLf & "/*HACK-END*/" & vbLf & "b{" & vbLf & "    top:0;" & vbLf & "}", xText)
        Finally
            xForm.Close()
        End Try
    End Sub

End Class
