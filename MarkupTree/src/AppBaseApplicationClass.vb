' Shared base for the tree editor's Markup and CSS modes, holding the document as TreeView nodes
' mirrored by the mSetting data tree. The constructor wires panels, node types, images and message
' channels onto the main form, and derived classes supply the parsing and serializing members
' (PasteSource, CopySource, LoadSource and the rest) that the base methods call. Destructive edits
' record a snapshot in mUndo first, and DoUndo replays entries, chaining while an entry's continue
' flag is set. Most config lookups branch on the ToolStripSourceType text, which is locked once
' the first undo entry exists. The class also runs dialogs, file backup and a SQLite history of
' opened paths.
Imports System.Text.RegularExpressions
Imports MarkupTreeLib.BelvoRo.VB

''' <summary>
''' Derived classes must implement every MustOverride member, because the shared code here calls
''' them, for example CopySource and PasteSource inside DeleteOnlyChecked.
''' </summary>
Public MustInherit Class AppBaseApplicationClass
    Implements AppApplicationInterface, IDisposable
    Public Enum enumApplicationType
        Markup
        CSS
    End Enum
    Public Enum enumSaveFileCheckMode
        None
        TargetChecked
        TargetNotChecked
    End Enum
    ''' <summary>
    ''' WithEvents fields let the class handle their events with Handles clauses; mUndo's
    ''' eFirstUpdate is handled below.
    ''' </summary>
    Protected WithEvents mTreeCtrl As TreeAndPanelContorlClass
    Protected WithEvents mMsg As MessageControlClass
    Protected WithEvents mIme As ImeClass
    Protected WithEvents mUndo As AppUndoClass
    ''' <summary>
    ''' Bound to mSetting in the constructor, so it saves and loads tree state through the same data
    ''' tree that holds the node contents.
    ''' </summary>
    Protected mTree As TreeViewSaveLoadClass
    Protected mSetting As DataClass
    Protected mForm As FormMarkupMain
    ''' <summary>
    ''' Stays True only while DeleteOnlyChecked deletes and re-pastes nodes, and is exposed through
    ''' LoadSourceNow.
    ''' </summary>
    Protected mLoadSourceNow As Boolean
    Protected mOpenFilePath As String = ""
    Protected mEncoding As System.Text.Encoding
    Protected mNewLine As String
    Protected mBom As Boolean = True
    Protected mContextMenu As AppMenuInterface
    Protected mFs As FileStreamClass
    Protected mPasteNode As TreeNode
    Protected mPropertyClass As AppPropertyInterface
    Protected mContextMenuClick As BaseContextMenuClass.dClick
    Protected mFormIncrementalSearch As FormIncrementalSearch
    Protected mDispTree As AppDispTreeInterface
    Protected mCarriageRetrun As String = ControlChars.CrLf
    Protected mNotIndent As Boolean
    Protected mIdentText As TextBox
    Protected mWordData As DataClass
    ''' <summary>
    ''' Maximum number of characters of node text that FilterNodeText keeps before it appends an
    ''' ellipsis.
    ''' </summary>
    Protected mTreeDispLength As Integer = 50
    ''' <summary>
    ''' Declared but not read anywhere in this class; ImeInput asks mIme directly.
    ''' </summary>
    Private mImeInput As Boolean
    Private disposedValue As Boolean

    ''' <summary>
    ''' PasteSource and InsertSourcePaste turn source text into nodes, and CopySource turns nodes
    ''' back into text filtered by check mode; the checked copy, cut and delete methods here are
    ''' built on these three.
    ''' </summary>
    Public MustOverride Function PasteSource(vTreeNode As TreeNode, vText As String) As TreeNode Implements AppApplicationInterface.PasteSource
    Public MustOverride Function InsertSourcePaste(vIndex As Integer, vTreeNode As TreeNode, vText As String, Optional vTopNodeName As String = "") As TreeNode Implements AppApplicationInterface.InsertSourcePaste
    Public MustOverride Function LoadSource(vFileName As String, vSelectedNode As TreeNode) As Boolean Implements AppApplicationInterface.LoadSource
    Public MustOverride Function CopySource(vTreeNode As TreeNode, vCheckMode As enumSaveFileCheckMode) As String Implements AppApplicationInterface.CopySource
    Public MustOverride Sub CreateContextMenu(vTreeNode As TreeNode) Implements AppApplicationInterface.CreateContextMenu
    Public MustOverride Function Save() As Boolean Implements AppApplicationInterface.Save
    Public MustOverride Function SaveAs(vEncoding As System.Text.Encoding) As Boolean Implements AppApplicationInterface.SaveAs
    Public MustOverride Sub SetGridViewColumn(vGridView As DataGridView) Implements AppApplicationInterface.SetGridViewColumn
    Public MustOverride Sub IdentTextAddHandler(vTextBox As TextBox) Implements AppApplicationInterface.IdentTextAddHandler
    Public MustOverride Sub IdentTextRemoveHandler(vTextBox As TextBox) Implements AppApplicationInterface.IdentTextRemoveHandler
    Public MustOverride Sub ExecuteProc(vName As String, vTag As String, vMenuSender As Object) Implements AppApplicationInterface.ExecuteProc
    Public MustOverride Function isEmptyElementByNode(vTreeNode As TreeNode, ByRef vEmptyElement As Hashtable) As Boolean Implements AppApplicationInterface.isEmptyElementByNode
    Public MustOverride Sub SetColor() Implements AppApplicationInterface.SetColor
    Public MustOverride Sub SetTreeDispLength() Implements AppApplicationInterface.SetTreeDispLength
    Public MustOverride ReadOnly Property EmptyElement As Hashtable Implements AppApplicationInterface.EmptyElement
    Protected MustOverride Sub GetNodePath(vTreeNode As TreeNode, vData As DataClass, Optional vClass As Boolean = False)
    ''' <summary>
    ''' The setup order matters: the tree controller and message channels must exist before panels,
    ''' groups and node types are registered on them, and the Top node and setting lists come last.
    ''' </summary>
    Public Sub New(vForm As FormMarkupMain, vText As TextBox)
        mForm = vForm
        mIdentText = vText
        mTreeCtrl = New TreeAndPanelContorlClass(mForm, mForm.TreeView1)
        mTree = New TreeViewSaveLoadClass(mForm.TreeView1)
        mIme = New ImeClass
        mSetting = New DataClass
        ' mSetting becomes the shared data store for both the save/load helper and the tree
        ' controller calls that take it as an argument.
        mTree.TreeData = mSetting
        mUndo = New AppUndoClass
        Dim F As New AppFontSettingClass
        F.SetFont(vForm)
        mMsg = New MessageControlClass
        ' Each channel is registered under a key and bound to a form control: an error message
        ' box, two status labels and a progress bar.
        With mMsg
            .Form = mForm
            .RegisterObject("Err", "MsgBox1", New MsgboxMessage("MarkupTree", MsgBoxStyle.Critical))
            .RegisterObject("SBar", mForm.StatusLabel1.Name, New StatusLabelMessage(mForm.StatusLabel1))
            .RegisterObject("NodeCount", mForm.lblNodeCount.Name, New StatusLabelMessage(mForm.lblNodeCount))
            .RegisterObject("プログレスバー", mForm.ToolStripProgressBar1.Name, New ProgressBarMessage(mForm.ToolStripProgressBar1, 10))
        End With
        mTreeCtrl.CreateControlSaveLoad(mForm)

        With mTreeCtrl
            ' Each panel type key maps to a form panel; TagType and VirtualTagType share
            ' PanelGeneric, so both node kinds edit through the same controls.
            .RegisterPanel("TopType", mForm.PanelTop)
            .RegisterPanel("TagType", mForm.PanelGeneric)
            .RegisterPanel("VirtualTagType", mForm.PanelGeneric)
            .RegisterPanel("CommentType", mForm.PanelComment)
            .RegisterPanel("InnerScriptType", mForm.PanelInnerScript)
            .RegisterPanel("TextType", mForm.PanelText)
            .RegisterPanel("ScriptType", mForm.PanelScript)
            .RegisterPanel("StyleType", mForm.PanelStyle)
            .RegisterPanel("SelectorType", mForm.PanelCss)
            .RegisterPanel("AtRuleType", mForm.PanelAtRule)
            .RegisterPanel("ExclusionType", mForm.PanelExclusion)
            .RegisterPanel("ExclamationType", mForm.PanelExclamation)
            .RegisterPanel("QuestionType", mForm.PanelQuestion)
            .RegisterPanel("ConditionalSectionType", mForm.PanelConditionalSection)
            .FillAllPanel()
            ' Each group lists the control names that belong to a panel type; TopType is created
            ' with no controls.
            .Ctrl.Group("TopType")
            With .Ctrl.Group("TagType")
                .AddControlName("grdMarkupProperty")
                .AddControlName("txtTag")
                .AddControlName("chkEmptyElement")
            End With
            ' The grid option is requested again after each group that uses the same grid name.
            .Ctrl.AddDataGridViewOption("grdMarkupProperty").ListOnly = True
            With .Ctrl.Group("VirtualTagType")
                .AddControlName("grdMarkupProperty")
                .AddControlName("txtTag")
                .AddControlName("chkEmptyElement")
            End With
            .Ctrl.AddDataGridViewOption("grdMarkupProperty").ListOnly = True
            .Ctrl.Group("CommentType").AddControlName("txtComment")
            With .Ctrl.Group("InnerScriptType")
                .AddControlName("txtInnerScript")
                .AddControlName("lblInnerScript")
            End With
            .Ctrl.Group("TextType").AddControlName("txtText")
            .Ctrl.Group("ScriptType").AddControlName("txtScript")
            .Ctrl.Group("StyleType").AddControlName("txtStyle")
            With .Ctrl.Group("SelectorType")
                .AddControlName("grdCssProperty")
                .AddControlName("txtSelector")
                .AddControlName("chkChildSelector")
            End With
            .Ctrl.AddDataGridViewOption("grdCssProperty").ListOnly = True
            .Ctrl.Group("AtRuleType").AddControlName("txtAtRule")
            .Ctrl.Group("ExclusionType").AddControlName("txtExclusion")
            .Ctrl.Group("ExclamationType").AddControlName("txtExclamation")
            .Ctrl.Group("QuestionType").AddControlName("txtQuestion")
            .Ctrl.Group("ConditionalSectionType").AddControlName("txtConditionalSection")
            ' Each node kind is tied to a panel type and an image key. The image keys must match
            ' the keys added to ImageList1 below.
            .RegisterNode("Top", "TopType", "Html16", "")
            .RegisterNode("HtmlTag", "TagType", "Tag16", "")
            .RegisterNode("VirtualTag", "VirtualTagType", "VirtualTag16", "")
            .RegisterNode("Comment", "CommentType", "Comment16", "")
            .RegisterNode("InnerScript", "InnerScriptType", "InnerScript16", "")
            .RegisterNode("HtmlText", "TextType", "Text16", "")
            .RegisterNode("Script", "ScriptType", "Text16", "")
            .RegisterNode("Style", "StyleType", "Text16", "")
            .RegisterNode("Selector", "SelectorType", "Selector16", "")
            .RegisterNode("Comment", "CommentType", "Comment16", "")
            .RegisterNode("AtRule", "AtRuleType", "AtRule16", "")
            .RegisterNode("Exclusion", "ExclusionType", "Exclusion16", "")
            .RegisterNode("Exclamation", "ExclamationType", "Exclamation16", "")
            .RegisterNode("Question", "QuestionType", "Question16", "")
            .RegisterNode("ConditionalSection", "ConditionalSectionType", "ConditionalSection16", "")
        End With
        ' Sets the base key name on the tree controller before the first node is added below.
        mTreeCtrl.BaseKeyName = "Key"
        ' The CSS icons are added under their own keys after the markup ones; the node
        ' registrations above refer to these keys.
        With mForm.ImageList1.Images
            .Add("Html16", My.Resources.Html16)
            .Add("Tag16", My.Resources.Tag16)
            .Add("Comment16", My.Resources.Comment16)
            .Add("Text16", My.Resources.Text16)
            .Add("Check16", My.Resources.Check16)
            .Add("NextCheck16", My.Resources.NextCheck16)
            .Add("CheckOff16", My.Resources.CheckOff16)
            .Add("Cut16", My.Resources.Cut16)
            .Add("Copy16", My.Resources.Copy16)
            .Add("CutCheck16", My.Resources.CutCheck16)
            .Add("CopyCheck16", My.Resources.CopyCheck16)
            .Add("Paste16", My.Resources.Paste16)
            .Add("Delete16", My.Resources.Delete16)
            .Add("Up16", My.Resources.Up16)
            .Add("Down16", My.Resources.Down16)
            .Add("Save16", My.Resources.Save16)
            .Add("Undo16", My.Resources.Undo16)
            .Add("Help16", My.Resources.Help16)
            .Add("OpenFile16", My.Resources.OpenFile16)
            .Add("InnerScript16", My.Resources.InnerScript16)
            .Add("CheckDialog16", My.Resources.CheckDialog16)
            .Add("OpenFolder2_16", My.Resources.OpenFolder2_16)
            .Add("Library16", My.Resources.Library16)
            .Add("Exclamation16", My.Resources.Exclamation16)
            .Add("Question16", My.Resources.Question16)
            .Add("ConditionalSection16", My.Resources.ConditionalSection16)
            .Add("VirtualTag16", My.Resources.VirtualTag16)
            .Add("AttributeEeitor16", My.Resources.AttributeEeitor16)
            .Add("RefreshArrow16", My.Resources.RefreshArrow16)

            .Add("AtRule16", My.Resources.CssAtRule16)
            .Add("Block16", My.Resources.CssBlock16)
            .Add("Comment16", My.Resources.CssComment16)
            .Add("Selector16", My.Resources.CssSelector16)
            .Add("Exclusion16", My.Resources.CssExclusion16)

        End With
        ' Menu images are looked up by the keys just added, so this block must follow the image
        ' list setup.
        With mForm
            .mnuFileSave.Image = .ImageList1.Images("Save16")
            .mnuHelpIndex.Image = .ImageList1.Images("Help16")
            .mnuFileNew.Image = .ImageList1.Images("OpenFile16")
            .mnuFileOpen.Image = .ImageList1.Images("OpenFolder2_16")
            .mnuCutOnlyChecked.Image = .ImageList1.Images("CutCheck16")
            .mnuCopyOnlyChecked.Image = .ImageList1.Images("CopyCheck16")
            .mnuUndo.Image = .ImageList1.Images("Undo16")
            .mnuAllCheck.Image = .ImageList1.Images("Check16")
            .mnuAllUnCheck.Image = .ImageList1.Images("CheckOff16")
            .mnuCheckCondition.Image = .ImageList1.Images("CheckDialog16")
            .mnuAttributeEditor.Image = .ImageList1.Images("AttributeEeitor16")
            .mnuReload.Image = .ImageList1.Images("RefreshArrow16")
            .mnuToolLibrary.Image = .ImageList1.Images("Library16")
        End With


        ' The root is added with key Top, which DeleteOnlyChecked later reads through Nodes("Top")
        ' and which the tree controller's paths resolve as "\Top".
        mTreeCtrl.AddNode(mForm.TreeView1.Nodes, "Top", "トップノード", "Top")
        ' The list must be filled before SelectStartupSettingType sets its text, and the work
        ' database table must exist before any history lookup.
        SetToolStripWriteSetting()
        SelectStartupSettingType()
        CreateWorkDatabase()
    End Sub
    ''' <summary>
    ''' Rebuilds the write-setting dropdown from the current mode's SettingTypeList in gConfig. Only
    ''' child threads whose Tag is one of the two setting-type tags contribute their Text.
    ''' </summary>
    Public Sub SetToolStripWriteSetting() Implements AppApplicationInterface.SetToolStripWriteSetting
        Dim xPath As String
        mForm.ToolStripWriteSetting.Items.Clear()
        ' Any source type other than Markup reads the Css branch of the config.
        If mForm.ToolStripSourceType.Text = "Markup" Then
            xPath = "\Home\Markup\SettingTypeList\"
        Else
            xPath = "\Home\Css\SettingTypeList\"
        End If
        With gConfig
            If .ExistsOfPath(xPath) Then
                With .ThreadOfPath(xPath)
                    For Each xName As String In .Key
                        If .DataType(xName) = DataClass.eDataType.Thread Then
                            With .Thread(xName)
                                If .Exists("Tag") Then
                                    If (.DataValue("Tag") = "SettingTypeType") Or (.DataValue("Tag") = "CssSettingTypeType") Then
                                        mForm.ToolStripWriteSetting.Items.Add(.DataValue("Text"))
                                    End If
                                End If
                            End With
                        End If
                    Next
                End With
            End If
        End With
        ' With no matching entries in the config, a single fixed default name is added, so the
        ' dropdown is never empty.
        If mForm.ToolStripWriteSetting.Items.Count = 0 Then
            mForm.ToolStripWriteSetting.Items.Add("標準")
        End If

    End Sub
    ''' <summary>
    ''' Sets the dropdown text to the startup choice stored in config, or to the same fixed default
    ''' name used by SetToolStripWriteSetting when no such entry exists.
    ''' </summary>
    Private Sub SelectStartupSettingType()
        Dim xPath As String
        If mForm.ToolStripSourceType.Text = "Markup" Then
            xPath = "\Home\Markup\SettingTypeList\SettingTypeListType\cboSettingTypeStartup\"
        Else
            xPath = "\Home\Css\SettingTypeList\SettingTypeListType\cboSettingTypeStartup\"
        End If
        If gConfig.ExistsOfPath(xPath) Then
            With gConfig.ThreadOfPath(xPath)
                mForm.ToolStripWriteSetting.Text = .DataValue("SelectedValue")
            End With
        Else
            mForm.ToolStripWriteSetting.Text = "標準"
        End If

    End Sub
    ''' <summary>
    ''' Fills vEmptyElement with the tag names listed as empty elements for the named setting type.
    ''' The table is cleared first, so an unknown name or a missing path leaves it empty instead of
    ''' stale.
    ''' </summary>
    Public Sub SetEmptyElementList(vSelectedSetting As String, ByRef vEmptyElement As Hashtable) Implements AppApplicationInterface.SetEmptyElementList
        ' The display name is mapped to the config thread key; an empty result means no setting
        ' type has that Text.
        Dim xType As String = ExistsSettingType(vSelectedSetting)
        Dim xPath As String
        If mForm.ToolStripSourceType.Text = "Markup" Then
            xPath = "\Home\Markup\SettingTypeList\"
        Else
            xPath = "\Home\Css\SettingTypeList\"
        End If
        vEmptyElement.Clear()
        If xType.Length > 0 Then
            If gConfig.ExistsOfPath(xPath) Then
                ' Each key under ListViewItem is taken as a tag name, stored with an empty value,
                ' because only key lookup is used.
                With gConfig.ThreadOfPath(xPath).Thread(xType).Thread("WriteSetting").Thread("WriteSettingType").Thread("livEmptyElementList").Thread("ListViewItem")
                    For Each xKey As String In .Key
                        vEmptyElement.Add(xKey, "")
                    Next
                End With
            End If
        End If
    End Sub
    ''' <summary>
    ''' The tag is upper-cased before lookup and Hashtable keys are case-sensitive by default, so
    ''' the list keys must be upper case; for example "br" is found only if "BR" was stored.
    ''' </summary>
    Public Function isEmptyElement(vTag As String, ByRef vEmptyElement As Hashtable) As Boolean Implements AppApplicationInterface.isEmptyElement
        Return vEmptyElement.ContainsKey(vTag.ToUpper)
    End Function
    ''' <summary>
    ''' Returns the config key of the first setting-type thread whose Text equals vSelectedSetting,
    ''' or "" when none matches. The caller gets the key, not the display text.
    ''' </summary>
    Public Function ExistsSettingType(vSelectedSetting As String) As String Implements AppApplicationInterface.ExistsSettingType
        Dim xPath As String
        If mForm.ToolStripSourceType.Text = "Markup" Then
            xPath = "\Home\Markup\SettingTypeList\"
        Else
            xPath = "\Home\Css\SettingTypeList\"
        End If
        With gConfig

            If .ExistsOfPath(xPath) Then
                With .ThreadOfPath(xPath)
                    For Each xName As String In .Key
                        If .DataType(xName) = DataClass.eDataType.Thread Then
                            With .Thread(xName)
                                If .Exists("Tag") Then
                                    If (.DataValue("Tag") = "SettingTypeType") Or (.DataValue("Tag") = "CssSettingTypeType") Then
                                        If .DataValue("Text") = vSelectedSetting Then
                                            Return xName
                                        End If
                                    End If
                                End If
                            End With
                        End If
                    Next
                End With
            End If
        End With
        Return ""
    End Function
    ''' <summary>
    ''' Puts the source of checked nodes under vTreeNode on the clipboard.
    ''' </summary>
    Protected Sub CopyOnlyChecked(vTreeNode As TreeNode) Implements AppApplicationInterface.CopyOnlyChecked
        Dim xResult As String = CopySource(vTreeNode, enumSaveFileCheckMode.TargetChecked)
        ' Clipboard.SetText throws on an empty string, so an empty result clears the clipboard.
        If xResult.Length > 0 Then
            Clipboard.SetText(xResult)
        Else
            Clipboard.Clear()
        End If
    End Sub
    ''' <summary>
    ''' A Nothing node means the whole document, starting from the Top node.
    ''' </summary>
    Public Sub CutOnlyChecked(vTreeNode As TreeNode) Implements AppApplicationInterface.CutOnlyChecked
        Dim xTreeNode As TreeNode
        If vTreeNode Is Nothing Then
            xTreeNode = mTreeCtrl.GetNode("\\Top")
        Else
            xTreeNode = vTreeNode
        End If

        ' The order is fixed: copy the checked nodes first, then snapshot the subtree for undo,
        ' and delete last. Reordering would lose the clipboard text or the undo data.
        CopyOnlyChecked(xTreeNode)
        SetUndoDataOfDelete(AppUndoClass.eBehavior.DeleteChecked, xTreeNode, False)
        DeleteOnlyChecked(xTreeNode)
    End Sub
    ''' <summary>
    ''' Removes the checked nodes under vTreeNode by serializing only the unchecked ones, deleting
    ''' vTreeNode, and pasting that text back at the same position.
    ''' </summary>
    Protected Sub DeleteOnlyChecked(vTreeNode As TreeNode)
        ' The text must be captured before any deletion, because afterwards the nodes it comes
        ' from are gone.
        Dim xText As String = CopySource(vTreeNode, enumSaveFileCheckMode.TargetNotChecked)

        Try
            mLoadSourceNow = True
            Dim xNode As TreeNode
            Dim xNext As TreeNode = Nothing
            Dim xParent As TreeNode = Nothing
            ' For the root, only the children of Top are deleted, which keeps the Top node itself.
            If vTreeNode.Parent Is Nothing Then
                xParent = mForm.TreeView1.Nodes("Top")
                ' The children are copied into a list first because deleting them while
                ' enumerating the Nodes collection would change it. They are then removed from
                ' last to first.
                Dim xNodeList As New ArrayList
                For Each xNode In xParent.Nodes
                    xNodeList.Add(xNode)
                Next
                xNodeList.Reverse()
                For Each xNode In xNodeList
                    DeleteNode(xNode)
                Next
            Else
                ' The next sibling is the anchor for reinsertion. The parent is kept only when no
                ' next sibling exists, and then the text is appended under it.
                xNext = vTreeNode.NextNode
                If xNext Is Nothing Then
                    xParent = vTreeNode.Parent
                End If
                DeleteNode(vTreeNode)
            End If

            ' If every node was checked, nothing is pasted back. The Finally block still resets
            ' mLoadSourceNow.
            If xText.Length = 0 Then
                Exit Sub
            End If
            ' Inserting at the old next sibling's index puts the new nodes where vTreeNode was;
            ' for example, if vTreeNode was child 2 and its sibling is now child 2, insertion goes
            ' at index 2.
            If xNext IsNot Nothing Then
                xNode = InsertSourcePaste(xNext.Index, xNext.Parent, xText, "")
            Else
                xNode = PasteSource(xParent, xText)
            End If
            mForm.ShowNodeAndPanel(xNode)

        Finally
            mLoadSourceNow = False
        End Try


    End Sub
    ''' <summary>
    ''' Undoes the newest entry in mUndo according to its recorded behavior, then removes it. If the
    ''' entry's continue flag is set, it recurses to undo the next entry as part of the same step.
    ''' </summary>
    Public Sub DoUndo() Implements AppApplicationInterface.DoUndo
        ' The previous panel key is reset so ChangePanel below starts without a remembered panel.
        mTreeCtrl.PreviousPanelFullPathKey = ""

        Dim xSelectNode As TreeNode = Nothing
        ' Change: the recorded data thread replaces the current one by name in its parent, and
        ' then the node is reselected and its panel and text are refreshed.
        If mUndo.GetBehavior = AppUndoClass.eBehavior.Change Then
            With mSetting.ThreadOfPath(mUndo.GetPath)
                .Parent.SetThread(.Name, mUndo.GetData)
            End With
            mForm.TreeView1.SelectedNode = mTreeCtrl.GetNode(mUndo.GetPath)
            mForm.TreeView1.SelectedNode.EnsureVisible()
            If mForm.ToolStripSourceType.Text = "CSS" Then
                mDispTree.ReIndex(mForm.TreeView1.SelectedNode.Parent)
            End If
            mTreeCtrl.ChangePanel(mForm, mForm.TreeView1.SelectedNode, mSetting)
            mDispTree.UpdateTreeNodeText(mUndo.GetPath)

        ElseIf (mUndo.GetBehavior = AppUndoClass.eBehavior.Delete) Or (mUndo.GetBehavior = AppUndoClass.eBehavior.DeleteChecked) Or (mUndo.GetBehavior = AppUndoClass.eBehavior.Move) Then
            ' For DeleteChecked, any node still present at the select path is deleted before the
            ' saved subtree is restored.
            If (mUndo.GetBehavior = AppUndoClass.eBehavior.DeleteChecked) Then
                If mTreeCtrl.GetNode(mUndo.GetSelectPath) IsNot Nothing Then
                    DeleteNode(mTreeCtrl.GetNode(mUndo.GetSelectPath))
                End If
            End If
            ' When the recorded anchor is the Top node, the snapshot is reloaded under it.
            ' Otherwise the recorded delete position picks the Boolean passed to
            ' LoadTreeAndPanelFromData.
            If mUndo.GetSelectPath = "\Top" Then
                xSelectNode = mTreeCtrl.GetNode(mUndo.GetSelectPath)
                mTreeCtrl.LoadTreeAndPanelFromData(mUndo.GetData, mTreeCtrl.GetNode(mUndo.GetSelectPath), mSetting, False)
            Else
                If mTreeCtrl.GetNode(mUndo.GetPath).Parent Is Nothing Then
                    xSelectNode = mTreeCtrl.GetNode(mUndo.GetPath)
                Else
                    xSelectNode = mTreeCtrl.GetNode(mUndo.GetPath).Parent
                End If
                If mUndo.GetDeletePosition = AppUndoClass.eDeletePosition.NextNode Then
                    mTreeCtrl.LoadTreeAndPanelFromData(mUndo.GetData, mTreeCtrl.GetNode(mUndo.GetPath), mSetting, True)
                Else
                    mTreeCtrl.LoadTreeAndPanelFromData(mUndo.GetData, mTreeCtrl.GetNode(mUndo.GetPath), mSetting, False)
                End If
            End If
            ' Node texts are refreshed from the anchor downward, and in CSS mode the anchor's
            ' children are reindexed.
            mDispTree.UpdateAllTreeNodeText(mTreeCtrl.GetFullPathOfKey(xSelectNode))

            If mForm.ToolStripSourceType.Text = "CSS" Then
                mDispTree.ReIndex(xSelectNode)
            End If
            mTreeCtrl.PreviousPanelFullPathKey = ""
            mTreeCtrl.ChangePanel(mForm, mForm.TreeView1.SelectedNode, mSetting)
            DisplayNodePath(mForm.TreeView1.SelectedNode)
            mForm.TreeView1.SelectedNode.EnsureVisible()

        ElseIf mUndo.GetBehavior = AppUndoClass.eBehavior.Add Then
            ' Add: the added node is deleted, and selection moves to its previous sibling or,
            ' failing that, its parent, so the selection never lands on a removed node.
            If mTreeCtrl.GetNodeFromPath(mUndo.GetPath).PrevNode IsNot Nothing Then
                xSelectNode = mTreeCtrl.GetNodeFromPath(mUndo.GetPath).PrevNode
            ElseIf mTreeCtrl.GetNodeFromPath(mUndo.GetPath).Parent IsNot Nothing Then
                xSelectNode = mTreeCtrl.GetNodeFromPath(mUndo.GetPath).Parent
            End If
            DeleteNode(mTreeCtrl.GetNodeFromPath(mUndo.GetPath))
            If xSelectNode IsNot Nothing Then
                mForm.TreeView1.SelectedNode = xSelectNode
                mForm.TreeView1.SelectedNode.EnsureVisible()
            End If
            If mForm.ToolStripSourceType.Text = "CSS" Then
                mDispTree.ReIndex(mForm.TreeView1.SelectedNode)
            End If
        End If
        ' Remove runs before the recursive call, so the recursion sees the next entry; it stops at
        ' the first entry without the continue flag.
        If mUndo.GetContinueFlag Then
            mUndo.Remove()
            DoUndo()
            mForm.TreeView1.Focus()
        Else
            mUndo.Remove()
            mForm.TreeView1.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Records an undo snapshot before a delete or move. It stores the saved subtree, the path of
    ''' the node to anchor the restore on, and whether that anchor is the next sibling or the
    ''' parent.
    ''' </summary>
    Public Sub SetUndoDataOfDelete(ByRef vBehavior As AppUndoClass.eBehavior, ByRef vTreeNode As TreeNode, Optional vContinueFlag As Boolean = False) Implements AppApplicationInterface.SetUndoDataOfDelete
        Dim xSelectNode As TreeNode = Nothing
        Dim xDeleteNode As TreeNode = Nothing
        Dim xContinueFlag As Boolean = vContinueFlag
        Dim xPosition As AppUndoClass.eDeletePosition
        ' Delete and Move snapshot vTreeNode itself. A Move forces the continue flag on, so one
        ' undo also replays the entry that follows it.
        If (vBehavior = AppUndoClass.eBehavior.Delete) Or (vBehavior = AppUndoClass.eBehavior.Move) Then
            If vTreeNode.NextNode IsNot Nothing Then
                xSelectNode = vTreeNode.NextNode
                xPosition = AppUndoClass.eDeletePosition.NextNode
            Else
                xSelectNode = vTreeNode.Parent
                xPosition = AppUndoClass.eDeletePosition.Parent
            End If
            xDeleteNode = vTreeNode
            If vBehavior = AppUndoClass.eBehavior.Move Then
                xContinueFlag = True
            Else
                xContinueFlag = False
            End If
        Else
            ' Any other behavior, such as DeleteChecked, snapshots the parent of vTreeNode (or
            ' vTreeNode when it is the root), so the whole surrounding subtree can be restored.
            If vTreeNode.Parent IsNot Nothing Then
                xDeleteNode = vTreeNode.Parent
            Else
                xDeleteNode = vTreeNode
            End If
            If xDeleteNode.NextNode IsNot Nothing Then
                xSelectNode = xDeleteNode.NextNode
                xPosition = AppUndoClass.eDeletePosition.NextNode
            Else
                xSelectNode = xDeleteNode.Parent
                xPosition = AppUndoClass.eDeletePosition.Parent
            End If
        End If

        With mUndo
            ' The subtree is serialized now, while the nodes still exist; the caller deletes them
            ' afterwards.
            .AddData(vBehavior, mTreeCtrl.SaveTreeAndPanelToData(xDeleteNode, mSetting), mTreeCtrl.GetFullPathOfKey(xSelectNode), xPosition, vTreeNode.Name, mTreeCtrl.GetFullPathOfKey(xDeleteNode), xContinueFlag)
        End With
    End Sub
    ''' <summary>
    ''' Swaps the context-menu node with the sibling vRange positions away, so -1 moves it up and +1
    ''' down. The target index must exist, or the Nodes indexer throws.
    ''' </summary>
    Protected Sub NodeMove(vRange As Integer)
        Dim xTreeNodeA As TreeNode = mContextMenu.TreeNode
        Dim xTreeNodeB As TreeNode = mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index + vRange)
        Dim xNewPanel As New TreeViewSaveLoadClass(mForm.TreeView1)
        ' The expanded state of both subtrees is saved before the swap and reapplied after it, so
        ' the swap does not collapse them.
        xNewPanel.SaveTreeViewExpanded(xTreeNodeA.Nodes)
        xNewPanel.SaveTreeViewExpanded(xTreeNodeB.Nodes)
        mTreeCtrl.SwapNode(xTreeNodeA, xTreeNodeB)
        xNewPanel.LoadTreeViewExpanded()
        ' The matching entries in the parent's data thread are swapped too, keeping data order the
        ' same as tree order for later serialization.
        mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(xTreeNodeA.Parent)).SwapData(xTreeNodeA.Name, xTreeNodeB.Name)
        xTreeNodeA.EnsureVisible()
        CreateContextMenu(xTreeNodeA)
    End Sub
    ''' <summary>
    ''' Removes the node and its panel data by the node's full key path.
    ''' </summary>
    Public Sub DeleteNode(vTreeNode As TreeNode) Implements AppApplicationInterface.DeleteNode
        With mTreeCtrl
            .RemoveNodeAndPanel(mSetting, .GetFullPathOfKey(vTreeNode))
        End With
    End Sub
    ''' <summary>
    ''' Same lookup by full key path, passed to the tree controller's WithOutTargetNode removal.
    ''' </summary>
    Public Sub DeleteNodeWithOutTargetNode(vTreeNode As TreeNode) Implements AppApplicationInterface.DeleteNodeWithOutTargetNode
        With mTreeCtrl
            .RemoveNodeAndPanelWithOutTargetNode(mSetting, .GetFullPathOfKey(vTreeNode))
        End With
    End Sub
    ''' <summary>
    ''' Chooses the write setting from the config's auto-select list: the first entry whose search
    ''' string matches, by regex or plain substring, either the source text or the file name sets
    ''' the dropdown and stops. If nothing matches, the current choice stays.
    ''' </summary>
    Protected Sub SelectSettingType(vText As String, vFileName As String)
        Dim xPath As String
        Dim xFileName As String
        xFileName = vFileName
        If mForm.ToolStripSourceType.Text = "Markup" Then
            xPath = "\Home\Markup\SettingTypeList\SettingTypeListType\livSettingTypeAutoSelectList\ListViewItem\"
        Else
            xPath = "\Home\Css\SettingTypeList\SettingTypeListType\livSettingTypeAutoSelectList\ListViewItem\"
        End If
        With gConfig.ThreadOfPath(xPath)
            For Each xID As String In .Key
                With .Thread(xID).Thread("SubItem")
                    ' The SearchRegexp value decides regex matching versus plain IndexOf, and
                    ' SearchIgnoreCase applies only to the regex path.
                    If .DataValue("SearchRegexp") = "有効" Then
                        Dim xOp As RegexOptions
                        If .DataValue("SearchIgnoreCase") = "区別しない" Then
                            xOp = RegexOptions.IgnoreCase
                        Else
                            xOp = RegexOptions.None
                        End If
                        ' The SearchTarget value decides whether the source text or the file name
                        ' is tested; any other value means the file name.
                        If .DataValue("SearchTarget") = "ソース" Then
                            If Regex.Match(vText, .DataValue("SearchString"), xOp).Success Then
                                mForm.ToolStripWriteSetting.Text = .DataValue("SearchSettingType")
                                Exit Sub
                            End If
                        Else
                            If Regex.Match(xFileName, .DataValue("SearchString"), xOp).Success Then
                                mForm.ToolStripWriteSetting.Text = .DataValue("SearchSettingType")
                                Exit Sub
                            End If
                        End If
                    Else
                        If .DataValue("SearchTarget") = "ソース" Then
                            If vText.IndexOf(.DataValue("SearchString")) > -1 Then
                                mForm.ToolStripWriteSetting.Text = .DataValue("SearchSettingType")
                                Exit Sub
                            End If
                        Else
                            If xFileName.IndexOf(.DataValue("SearchString")) > -1 Then
                                mForm.ToolStripWriteSetting.Text = .DataValue("SearchSettingType")
                                Exit Sub
                            End If
                        End If
                    End If
                End With
            Next
        End With

    End Sub
    ''' <summary>
    ''' Shows the path to vTreeNode as clickable links, one link per path segment, with each link's
    ''' data set to that segment's key.
    ''' </summary>
    Public Sub DisplayNodePath(vTreeNode As TreeNode) Implements AppApplicationInterface.DisplayNodePath
        Dim xName As New DataClass
        GetNodePath(vTreeNode, xName, True)
        Dim xDisplayLength As Integer = 31  ' リンクとして使える文字数30字、開始位置0なので。
        ' Above 31 segments, entries numbered from Count-31 down to 1 are removed, keeping the
        ' first and the last 30. For example, with 40 segments, entries 9 through 1 go and 31
        ' remain. Removing from the top down keeps the lower numbers valid.
        If xName.Count > 31 Then
            For xNum As Integer = xName.Count - xDisplayLength To 1 Step -1
                xName.RemoveDataOfNumber(xNum)
            Next
        End If
        ' Link offsets assume the text is the values joined by this three-character separator. For
        ' example, "html > body" gives links at (0,4) and (7,4).
        Dim xSeparate As String = " > "
        With mForm.linkTagPath
            .Text = xName.GetAllDataValue(xSeparate)
            If .Text = "" Then
                .Visible = False
            Else
                .Visible = True
            End If
            .Links.Clear()
            Dim xStart As Integer = 0
            With xName
                For Each xKey As String In .Key
                    If mForm.linkTagPath.Links.Count >= 31 Then
                        Exit For
                    Else
                        If .DataValue(xKey).Length > 0 Then
                            mForm.linkTagPath.Links.Add(xStart, .DataValue(xKey).Length, xKey)
                            ' Empty values get no link and do not advance the offset.
                            xStart = xStart + .DataValue(xKey).Length + xSeparate.Length
                        End If
                    End If
                Next
            End With
        End With
    End Sub
    ''' <summary>
    ''' Opens the selection dialog on the data subtree of vNode, passing the node path joined with
    ''' "/".
    ''' </summary>
    Public Sub ShowSelect(vNode As TreeNode) Implements AppApplicationInterface.ShowSelect
        Try
            ' gDaialogFlag stays True while the modal dialog is open and is reset in Finally,
            ' after which CheckOtherProgramEdit runs even when the dialog failed.
            gDaialogFlag = True

            Dim xForm As New FormSelect
            With xForm
                .App = Me
                .MainForm = mForm
                .TreeCtrl = mTreeCtrl
                .TopNode = mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(vNode))
                Dim xD As New DataClass
                GetNodePath(vNode, xD, False)
                .Path = xD.GetAllDataValue("/")
                .ShowDialog(mForm)
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            gDaialogFlag = False
            mForm.CheckOtherProgramEdit()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the attribute editor on vNode's data. It saves first, takes an undo snapshot and
    ''' detaches the grid handlers, then restores handlers and refreshes the views afterwards.
    ''' </summary>
    Public Sub ShowAttributeEditor(vNode As TreeNode) Implements AppApplicationInterface.ShowAttributeEditor
        Try
            gDaialogFlag = True
            ' Tree state and the selected panel are written into mSetting first, so the editor and
            ' the undo snapshot see the latest edits.
            With New TreeViewSaveLoadClass(mForm.TreeView1)
                .TreeData = mSetting
                .Save(Nothing)
            End With
            mTreeCtrl.SavePanelOfSelectedNode(mForm, mSetting, mForm.TreeView1.SelectedNode)
            ' A DeleteChecked snapshot lets the editor's whole effect be undone in one step.
            SetUndoDataOfDelete(AppUndoClass.eBehavior.DeleteChecked, vNode, False)
            ' Grid handlers are detached during the dialog so that changes the editor makes do not
            ' trigger them; the grid for the current mode is chosen.
            If mForm.ToolStripSourceType.Text = "Markup" Then
                mPropertyClass.GridPropertyRemoveHandler(mForm.grdMarkupProperty)
            Else
                mPropertyClass.GridPropertyRemoveHandler(mForm.grdCssProperty)
            End If
            Dim xForm As New FormAttributeEditor(mForm, mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(vNode)), Me, mPropertyClass)
            With xForm.AppAttributeEditor
                Dim xD As New DataClass
                GetNodePath(vNode, xD, False)
                .Path = xD.GetAllDataValue("/")
            End With
            xForm.ShowDialog(mForm)
            xForm.Close()
            ' After the dialog, the handlers are reattached and GridProperty is pointed back at
            ' the mode's grid.
            If mForm.ToolStripSourceType.Text = "Markup" Then
                mPropertyClass.GridPropertyAddHandler(mForm.grdMarkupProperty)
                mPropertyClass.GridProperty = mForm.grdMarkupProperty
            Else
                mPropertyClass.GridPropertyAddHandler(mForm.grdCssProperty)
                mPropertyClass.GridProperty = mForm.grdCssProperty
            End If
            With mTreeCtrl
                ' The previous panel key is cleared before ChangePanel, as in DoUndo. The panel shown
                ' is the selected node's, which may be below vNode (the top node from the Edit menu).
                .PreviousPanelFullPathKey = ""
                .ChangePanel(mForm, mForm.TreeView1.SelectedNode, mSetting)
            End With
            DisplayNodePath(mForm.TreeView1.SelectedNode)
            mDispTree.UpdateAllTreeNodeText(mTreeCtrl.GetFullPathOfKey(vNode))

        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            gDaialogFlag = False
            mForm.CheckOtherProgramEdit()
        End Try
    End Sub
    Public Sub CloseIncrementalSearchForm() Implements AppApplicationInterface.CloseIncrementalSearchForm
        If mFormIncrementalSearch IsNot Nothing Then mFormIncrementalSearch.Close()
    End Sub
    Public Sub HideIncrementalSearchForm() Implements AppApplicationInterface.HideIncrementalSearchForm
        If mFormIncrementalSearch IsNot Nothing AndAlso mFormIncrementalSearch.Visible Then mFormIncrementalSearch.Hide()
    End Sub
    ''' <summary>
    ''' Shows a colour dialog seeded from vString and returns "#RRGGBB", or "" if cancelled. Custom
    ''' colours are read from and written back to vConfig.
    ''' </summary>
    Public Function ShowColorDialog(vString As String, vConfig As DataClass, vForm As Form) As String Implements AppApplicationInterface.ShowColorDialog
        Dim xReturnString As String = ""
        Dim xColorDialog As New ColorDialogEx
        xColorDialog.ParentForm = vForm
        ' The last six characters are read as hex with FF alpha prepended; for example "#336699"
        ' becomes 0xFF336699. Shorter strings leave the dialog's default colour.
        If vString.Length >= 6 Then
            xColorDialog.Color = Drawing.Color.FromArgb(Convert.ToInt32("FF" & Right(vString, 6), 16))
        End If
        xColorDialog.FullOpen = True
        xColorDialog.AnyColor = True
        xColorDialog.SolidColorOnly = True

        ' Custom colours are stored as keys in the CustomColors thread and fill the array in key
        ' order.
        Dim xStringArray(16) As Integer
        If vConfig.Exists("CustomColors") Then
            Dim xC As DataClass = vConfig.Thread("CustomColors")
            Dim xCount As Integer = 0
            For Each xKey As String In xC.Key
                xStringArray(xCount) = CType(xC.DataValue(xKey), Integer)
                xCount += 1
            Next
            xC = Nothing
            xColorDialog.CustomColors = xStringArray
        End If

        xColorDialog.ShowHelp = True
        ' ToArgb gives "FF336699" in hex, and its last six characters are kept, so the result is
        ' "#336699".
        If xColorDialog.ShowDialog = DialogResult.OK Then
            xReturnString = "#" & Right(xColorDialog.Color.ToArgb.ToString("X"), 6)
        End If

        ' カスタマイズカラーの保存
        vConfig.CreateThread("CustomColors").Clear()
        ' The custom colours are written back whether the dialog was confirmed or cancelled.
        Dim xCount2 As Integer = 0
        For Each xColor As Integer In xColorDialog.CustomColors
            vConfig.Thread("CustomColors").AddData(xColor.ToString, "")
            xCount2 += 1
        Next

        xColorDialog.Dispose()
        xColorDialog = Nothing

        Return xReturnString

    End Function
    ''' <summary>
    ''' Runs the property class's common key handling first, then turns Enter into a Tab so focus
    ''' moves to the next control.
    ''' </summary>
    Protected Sub mIdentText_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)
        Try
            CType(PropertyClass, AppBasePropertyClass).CommonKeyDownProc(e.KeyCode)
            If e.KeyCode = Keys.Enter Then
                SendKeys.Send("{TAB}")
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    Protected Sub mIdentText_KeyPress(sender As Object, e As KeyPressEventArgs)
        Try
            ' Enter (CR) and Escape (&H1B) are marked handled so the text box does not process
            ' them as characters.
            If (e.KeyChar = ControlChars.Cr) OrElse (e.KeyChar = ChrW(&H1B)) Then
                e.Handled = True
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Both check helpers forward to the tree controller for vTreeNode.
    ''' </summary>
    Public Sub CheckAllNode(vTreeNode As TreeNode) Implements AppApplicationInterface.CheckAllNode
        mTreeCtrl.CheckAllNode(vTreeNode)
    End Sub
    Public Sub UnCheckAllNode(vTreeNode As TreeNode) Implements AppApplicationInterface.UnCheckAllNode
        mTreeCtrl.UnCheckAllNode(vTreeNode)
    End Sub
    ''' <summary>
    ''' Called after a node is added. It saves tree and panel state, records an Add undo for the
    ''' currently selected node, and rebuilds its context menu, so the new node must already be
    ''' selected.
    ''' </summary>
    Protected Sub InsertNodeSub()
        With New TreeViewSaveLoadClass(mForm.TreeView1)
            .TreeData = mSetting
            .Save(Nothing)
        End With
        mTreeCtrl.SavePanelOfSelectedNode(mForm, mSetting, mForm.TreeView1.SelectedNode)
        ' DoUndo's Add branch later deletes the node at this path.
        mUndo.Add(AppUndoClass.eBehavior.Add, mTreeCtrl.GetFullPathOfKey(mForm.TreeView1.SelectedNode), False)
        CreateContextMenu(mForm.TreeView1.SelectedNode)
    End Sub

    ''' <summary>
    ''' Once the first undo entry exists, switching between Markup and CSS is disabled, since most
    ''' logic here branches on that setting.
    ''' </summary>
    Private Sub mUndo_eFirstUpdate() Handles mUndo.eFirstUpdate
        mForm.ToolStripSourceType.Enabled = False
    End Sub
    ''' <summary>
    ''' Copies vFilePath into a backup folder next to it when backup is enabled in config. Failures
    ''' are rethrown with a stage-specific message plus the original message.
    ''' </summary>
    Protected Sub BackupFile(vFilePath As String)
        Dim xConfig As DataClass = gConfig.Thread("Home").Thread("HomeType")
        ' Backup is skipped only when Checked is exactly "False"; any other value, including a
        ' missing one, leaves it enabled.
        If xConfig.Thread("chkBackup").DataValue("Checked") <> "False" Then
            Dim xFolderName As String = IO.Path.GetDirectoryName(vFilePath)
            Dim xFileName As String = IO.Path.GetFileName(vFilePath)
            With xConfig
                Dim xBackupFolder As DataClass = .Thread("txtBackupFolder")
                ' One leading backslash of the configured folder is stripped before joining; for
                ' example "C:\web\index.html" with "\bak" gives "C:\web\bak".
                xFolderName &= "\" & Regex.Replace(xBackupFolder.DataValue("Text"), "^\\", "")
                xBackupFolder = Nothing
                Try
                    IO.Directory.CreateDirectory(xFolderName)
                Catch ex As Exception
                    Throw New Exception("バックアップの作成でエラーが発生しました。(フォルダ作成)" & Environment.NewLine & ex.Message)
                End Try
                Dim xDest As String = xFolderName & "\" & xFileName
                ' History mode needs Checked to be exactly "True"; it then uses a name from
                ' CreateFileName instead of overwriting the same file name.
                If .Thread("chkBackupHistory").DataValue("Checked") = "True" Then
                    xDest = xFolderName & "\" & FileSystemClass.CreateFileName(xFileName, xFolderName)
                End If
                Try
                    ' An existing destination is deleted first, because File.Copy without
                    ' overwrite throws when the target exists.
                    If IO.File.Exists(xDest) Then
                        FileSystemClass.DeleteFile(xDest, 5)
                    End If
                    IO.File.Copy(vFilePath, xDest)
                Catch ex As Exception
                    Throw New Exception("バックアップの作成でエラーが発生しました。(コピー)" & Environment.NewLine & ex.Message)
                End Try
            End With
        End If
    End Sub
    ''' <summary>
    ''' Creates the FileHistory table on first run; Path is the primary key, so each path can be
    ''' stored once.
    ''' </summary>
    Private Sub CreateWorkDatabase()
        With gSqlWork
            If Not .ExistsTable("FileHistory") Then
                .ExecuteNonQuery("create table FileHistory (Path text, primary key (Path))")
            End If
        End With
    End Sub
    ''' <summary>
    ''' Inserts one path row; inserting a path that is already present violates the primary key.
    ''' </summary>
    Protected Sub InsertFileHistory(vFilePath As String)

        Dim xSql As New SqlCreateClass(New SqlModuleSQLite)

        With gSqlWork
            xSql.TableName = "FileHistory"
            xSql.PushItemAndValue("Path", vFilePath)
            .ExecuteNonQuery(xSql.CreateInsert)
        End With
    End Sub
    ''' <summary>
    ''' True when the history holds the file path itself or its immediate directory. For example,
    ''' "C:\web\a.html" matches a row "C:\web", but not one for "C:\".
    ''' </summary>
    Protected Function ExistsHistoryOfFilePath(vFilePath As String) As Boolean
        Dim xDir As String = IO.Path.GetDirectoryName(vFilePath)
        Dim xSql As New SqlCreateClass(New SqlModuleSQLite)
        Dim xBlock As New SqlBlockClass(xSql)
        ' Both conditions go into one "or" block, which becomes the WHERE clause of a count query.
        With xSql.Block("or", "条件", "")
            .AddOperator("Path", "=", vFilePath)
            .AddOperator("Path", "=", xDir)
        End With
        With xSql
            .PushItem("count(*)")
            .TableName = "FileHistory"
            .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere
        End With

        If gSqlWork.GetRecordCount(xSql.CreateSelect) = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Runs its cleanup once: disposedValue is set after the first call, so later calls do
        ' nothing.
        If Not Me.disposedValue Then
            If disposing Then
                mIme.Dispose()
                ' mPropertyClass is cast to AppBasePropertyClass here, so the property object must
                ' be of that type when disposing.
                CType(mPropertyClass, AppBasePropertyClass).Dispose()
                mSetting.Clear()
                mSetting = Nothing
                mTreeCtrl = Nothing
                mMsg = Nothing
                mIme = Nothing
                mUndo = Nothing
                mTree = Nothing
                mForm = Nothing
                ' The menu is cleared, or its shortcuts would still fire on the form.
                CType(mContextMenu, BaseContextMenuClass).AllClear()
                mContextMenu = Nothing
                mFs = Nothing
                mPropertyClass = Nothing
                mFormIncrementalSearch = Nothing
                mDispTree = Nothing

            End If

        End If
        Me.disposedValue = True
    End Sub
    Public MustOverride Sub Dispose() Implements IDisposable.Dispose
    ''' <summary>
    ''' A Nothing sender is ignored; otherwise the sender is treated as a ToolStripMenuItem.
    ''' </summary>
    Protected Sub MenuEnabled(vMenuSender As Object, Optional vEnabled As Boolean = True)
        If vMenuSender IsNot Nothing Then
            CType(vMenuSender, ToolStripMenuItem).Enabled = vEnabled
        End If
    End Sub

    ''' <summary>
    ''' Shortens node text for display. Text longer than mTreeDispLength is cut and "..." is
    ''' appended, so 60 characters with the default 50 becomes 53.
    ''' </summary>
    Public Function FilterNodeText(vText As String) As String Implements AppApplicationInterface.FilterNodeText
        Dim xRet As String = ""
        If vText.Length > mTreeDispLength Then
            xRet = Left(vText, mTreeDispLength) & "..."
        Else
            xRet = vText
        End If
        ' CRLF pairs are removed after truncation, so they count toward the length limit; lone CR
        ' or LF characters remain.
        xRet = xRet.Replace(ControlChars.CrLf, "")
        Return xRet
    End Function
    Public MustOverride ReadOnly Property DispTree As AppDispTreeInterface Implements AppApplicationInterface.DispTree
    Public MustOverride ReadOnly Property CssClassList As AppCssClassListClass Implements AppApplicationInterface.CssClassList
    Public Property IdentText As TextBox Implements AppApplicationInterface.IdentText
        Set(value As TextBox)
            mIdentText = value
        End Set
        Get
            Return mIdentText
        End Get
    End Property
    Public ReadOnly Property Undo As AppUndoClass Implements AppApplicationInterface.Undo
        Get
            Return mUndo
        End Get
    End Property
    Public ReadOnly Property TreeCtrl As TreeAndPanelContorlClass Implements AppApplicationInterface.TreeCtrl
        Get
            Return mTreeCtrl
        End Get
    End Property
    Public ReadOnly Property Tree As TreeViewSaveLoadClass Implements AppApplicationInterface.Tree
        Get
            Return mTree
        End Get
    End Property
    Public ReadOnly Property Msg As MessageControlClass Implements AppApplicationInterface.Msg
        Get
            Return mMsg
        End Get
    End Property
    Public ReadOnly Property Setting As DataClass Implements AppApplicationInterface.Setting
        Get
            Return mSetting
        End Get
    End Property
    Public ReadOnly Property OpenFilePath As String Implements AppApplicationInterface.OpenFilePath
        Get
            Return mOpenFilePath
        End Get
    End Property
    Public ReadOnly Property Encoding As System.Text.Encoding Implements AppApplicationInterface.Encoding
        Get
            Return mEncoding
        End Get
    End Property
    Public ReadOnly Property Bom As Boolean Implements AppApplicationInterface.Bom
        Get
            Return mBom
        End Get
    End Property
    Public ReadOnly Property PasteNode As TreeNode Implements AppApplicationInterface.PasteNode
        Get
            Return mPasteNode
        End Get
    End Property
    Public ReadOnly Property ContextMenu As AppMenuInterface Implements AppApplicationInterface.ContextMenu
        Get
            Return mContextMenu
        End Get
    End Property
    Public ReadOnly Property LoadSourceNow As Boolean Implements AppApplicationInterface.LoadSourceNow
        Get
            Return mLoadSourceNow
        End Get
    End Property
    Public ReadOnly Property PropertyClass As AppPropertyInterface Implements AppApplicationInterface.PropertyClass
        Get
            Return mPropertyClass
        End Get
    End Property
    Public ReadOnly Property FormIncrementalSearch As FormIncrementalSearch Implements AppApplicationInterface.FormIncrementalSearch
        Get
            Return mFormIncrementalSearch
        End Get
    End Property
    ''' <summary>
    ''' Returns False when mIme is Nothing, as after Dispose, because the getter then ends without a
    ''' Return.
    ''' </summary>
    Public ReadOnly Property ImeInput As Boolean Implements AppApplicationInterface.ImeInput
        Get
            If mIme IsNot Nothing Then
                Return mIme.IsConversion
            End If
        End Get
    End Property
    Public ReadOnly Property NewLine As String Implements AppApplicationInterface.NewLine
        Get
            Return mNewLine
        End Get
    End Property

End Class
