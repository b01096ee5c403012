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
        Dim xError As Exception = Nothing
        Dim xTimer As New Timer With {.Interval = 100}
        AddHandler xTimer.Tick,
            Sub()
                Dim xDialog As FormSetting = Application.OpenForms.OfType(Of FormSetting)().FirstOrDefault()
                If xDialog Is Nothing OrElse Not xDialog.Visible Then Exit Sub
                xTimer.Stop()
                Try
                    vAction(xDialog)
                Catch ex As Exception
                    xError = ex
                    If xDialog.Visible Then xDialog.btnCancel.PerformClick()
                End Try
            End Sub
        xTimer.Start()
        vMain.mnuToolSetting.PerformClick()
        xTimer.Dispose()
        If xError IsNot Nothing Then Throw New Exception("in the settings dialog", xError)
    End Sub

    Private Shared Function CallPrivate(vObject As Object, vName As String, ParamArray vArgs() As Object) As Object
        Return vObject.GetType().GetMethod(vName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(vObject, vArgs)
    End Function

    Private Shared Function GetPrivate(vObject As Object, vName As String) As Object
        ' A WithEvents field is kept under its name with a leading underscore.
        Dim xField As FieldInfo = vObject.GetType().GetField(vName, BindingFlags.NonPublic Or BindingFlags.Instance)
        If xField Is Nothing Then xField = vObject.GetType().GetField("_" & vName, BindingFlags.NonPublic Or BindingFlags.Instance)
        Return xField.GetValue(vObject)
    End Function

    ''' <summary>
    ''' Selects the node at the path of node texts below 共通設定, e.g. "マークアップ設定/タイプ別設定".
    ''' </summary>
    Private Shared Function SelectNode(vDialog As FormSetting, vTextPath As String) As TreeNode
        Dim xNode As TreeNode = vDialog.TreeView1.Nodes(0)
        If vTextPath <> "" Then
            For Each xText As String In vTextPath.Split("/"c)
                xNode = xNode.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = xText)
            Next
        End If
        vDialog.TreeView1.SelectedNode = xNode
        Application.DoEvents()
        Return xNode
    End Function

    ''' <summary>
    ''' Right-clicks the node as TreeView1_MouseClick does and clicks the menu item whose Tag is
    ''' vTag (sub-menus included). Returns False when the menu has no such item.
    ''' </summary>
    Private Shared Function ClickContextMenu(vDialog As FormSetting, vNode As TreeNode, vTag As String) As Boolean
        vDialog.TreeView1.SelectedNode = vNode
        Select Case CStr(vNode.Tag)
            Case "SettingTypeListType" : CallPrivate(vDialog, "CreateContextMenuSettingTypeList", vNode)
            Case "SettingTypeType", "CssSettingTypeType" : CallPrivate(vDialog, "CreateContextMenuSettingType", vNode)
            Case Else : CallPrivate(vDialog, "CreateContextMenuSetting", vNode)
        End Select
        Dim xMenu As BaseContextMenuClass = GetPrivate(vDialog, "mContextMenu")
        Dim xItem As ToolStripMenuItem = FindItem(xMenu.ContextMenuStrip.Items, vTag)
        If xItem Is Nothing Then Return False
        xItem.PerformClick()
        Application.DoEvents()
        Return True
    End Function

    Private Shared Function FindItem(vItems As ToolStripItemCollection, vTag As String) As ToolStripMenuItem
        For Each xItem As ToolStripMenuItem In vItems.OfType(Of ToolStripMenuItem)()
            If CStr(xItem.Tag) = vTag Then Return xItem
            Dim xSub As ToolStripMenuItem = FindItem(xItem.DropDownItems, vTag)
            If xSub IsNot Nothing Then Return xSub
        Next
        Return Nothing
    End Function

    Private Shared Function Texts(vNodes As TreeNodeCollection) As String
        Return String.Join(",", vNodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
    End Function

    Private Shared Function ReadSettings() As DataClass
        Dim xData As New DataClass
        Call New DataSaveLoadClass().LoadXml(xData, gIniFileName, "config")
        Return xData
    End Function

    ''' <summary>
    ''' Puts the settings file and gConfig back to vText.
    ''' </summary>
    Private Shared Sub RestoreSettings(vText As String)
        File.WriteAllText(gIniFileName, vText)
        gConfig.Clear()
        Call New DataSaveLoadClass().LoadXml(gConfig, gIniFileName, "config")
    End Sub

    ''' <summary>
    ''' The markup profile thread whose node text is vText, or Nothing.
    ''' </summary>
    Private Shared Function Profile(vData As DataClass, vText As String) As DataClass
        With vData.ThreadOfPath("\Home\Markup\SettingTypeList")
            For Each xKey As String In .Key
                If .DataType(xKey) = DataClass.eDataType.Thread AndAlso .Thread(xKey).DataValue("Text") = vText Then Return .Thread(xKey)
            Next
        End With
        Return Nothing
    End Function

    <Fact>
    Public Sub SettingsTreeMenuAddsRenamesCopiesMovesAndDeletesSettings()
        Dim xMain As FormMarkupMain = StartMainWindow()
        Dim xBefore As String = File.ReadAllText(gIniFileName)
        Messages.Clear()
        Try
            InSettingDialog(xMain,
                Sub(d)
                    Dim xList As TreeNode = SelectNode(d, "マークアップ設定/タイプ別設定")
                    Assert.True(ClickContextMenu(d, xList, "Insert"))
                    Dim xNew As TreeNode = xList.Nodes(1)
                    Assert.Equal("標準,タイプ別設定1", Texts(xList.Nodes))
                    Assert.Equal("ツリー設定1,単語設定1,入出力設定1", Texts(xNew.Nodes))
                    Assert.Same(xNew.Nodes(0), d.TreeView1.SelectedNode)
                    ' 名前を変更: the label edit ends with the new text.
                    Assert.True(ClickContextMenu(d, xNew, "RenameWriteSetting"))
                    CallPrivate(d, "TreeView1_AfterLabelEdit", d.TreeView1, New NodeLabelEditEventArgs(xNew, "xhtml"))
                    Assert.Equal("xhtml", xNew.Text)
                    Assert.True(ClickContextMenu(d, xNew, "Copy"))
                    Assert.Equal("標準,xhtml,xhtml1", Texts(xList.Nodes))
                    Assert.True(ClickContextMenu(d, xNew, "Up"))
                    Assert.True(ClickContextMenu(d, xList.Nodes(1), "Down"))
                    Assert.Equal("xhtml,xhtml1,標準", Texts(xList.Nodes))
                    ' 標準's 入出力設定, as edited, replaces xhtml's own one.
                    SelectNode(d, "マークアップ設定/タイプ別設定/標準/入出力設定")
                    d.txtIndentLength.Text = "3"
                    Assert.True(ClickContextMenu(d, xList.Nodes(2).Nodes(2), "CopySetting-xhtml"))
                    Assert.Equal(3, xList.Nodes(0).Nodes.Count)
                    ' 標準 offers no 削除; xhtml1 goes.
                    Assert.False(ClickContextMenu(d, xList.Nodes(2), "Delete"))
                    Assert.True(ClickContextMenu(d, xList.Nodes(1), "Delete"))
                    Assert.Equal("xhtml,標準", Texts(xList.Nodes))
                    d.btnOk.PerformClick()
                End Sub)
            Assert.Empty(Messages)
            Dim xSaved As DataClass = ReadSettings()
            Assert.Null(Profile(xSaved, "xhtml1"))
            With Profile(xSaved, "xhtml")
                Assert.Equal("SettingTypeType", .DataValue("Tag"))
                Assert.Equal("3", .ThreadOfPath("\WriteSetting\WriteSettingType\txtIndentLength").DataValue("Text"))
            End With
            ' The main window's type-specific setting box lists the new setting.
            Assert.Equal({"xhtml", "標準"}, xMain.ToolStripWriteSetting.Items.Cast(Of String)().ToArray())
        Finally
            xMain.Close()
            RestoreSettings(xBefore)
        End Try
    End Sub

End Class
