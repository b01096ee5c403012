' Parses markup text into a tree shown in the form's TreeView, keeps each node's panel data in
' mSetting, and turns that data back into markup. LoadSource and PasteSourceSub share one parse
' path: SetStOptions switches tokenizer features, SetEmptyElementStting picks the empty-element
' mode, then ParseOfHtmlClass hands its result to the display tree. CopySource and SaveSub go the
' other way: they refresh the empty-element, no-edit and end-slash tables and reset the indent
' flag and both stacks, then the recursive SaveFile walks the node data and writes into a
' StringBuilder or straight to mFs. Context-menu commands all enter through ExecuteProc, which
' records undo data before deletes, single-node cuts, pastes and moves. Nearly every decision
' reads the write setting named in the toolbar, looked up under \Home\Markup\SettingTypeList\ in
' gConfig.
Option Explicit On
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.SQLite
Imports MarkupTreeLib.BelvoRo.VB
Imports MarkupTree.BelvoRo.VB
Imports Sgry

''' <summary>
''' Markup version of the base application class. It owns the display tree, property grid, context
''' menu and CSS class list for this form. It also holds the tables and stacks that SaveFile and its
''' helpers share while one document or fragment is being written.
''' </summary>
Public Class AppMarkupApplicationClass
    Inherits AppBaseApplicationClass
    ''' <summary>
    ''' Filled by SetNeedEndSlashList with the list-item keys whose EmptyElement sub-item reads
    ''' "有効". SaveFile and GetTagString look up the upper-cased tag name here to decide whether a
    ''' start tag ends with " /&gt;" when slash mode is off.
    ''' </summary>
    Private mNeedEndSlash As New Hashtable
    ''' <summary>
    ''' Empty-element names for the selected setting, filled by SetEmptyElementList. The same
    ''' Hashtable goes to the parser, the context menu and isEmptyElement, and the EmptyElement
    ''' property hands out this object, so a change made through any of them is seen by all.
    ''' </summary>
    Private mEmptyElement As New Hashtable
    ''' <summary>
    ''' No-edit tag names, rebuilt by SetNoEditTagList before every write. SaveFile looks up the
    ''' upper-cased tag name here to decide whether to push onto or pop from mNoEditTagFlag.
    ''' </summary>
    Private mNoEditTag As New Hashtable
    ''' <summary>
    ''' Holds one entry for each open element that CheckNotBreak matched. While it is not empty,
    ''' WriteData adds no line breaks and GetIndent returns "", so the whole element comes out on
    ''' one line.
    ''' </summary>
    Private mNotBreakStack As New Stack
    ''' <summary>
    ''' Holds one entry for each open no-edit element. While it is not empty, tags are written with
    ''' no indent and WriteData adds no line breaks, so the element's contents keep their layout.
    ''' </summary>
    Private mNoEditTagFlag As New Stack
    Private mCssClassList As AppCssClassListClass

    ''' <summary>
    ''' The order here matters. mDispTree must exist before SetGridViewColumn and SetColor, because
    ''' both read colours through it. mFormIncrementalSearch must exist before the property class
    ''' that receives it, and the click delegate must exist before AddCustomMenu is given it.
    ''' </summary>
    Public Sub New(
              ByVal vForm As FormMarkupMain,
              ByVal vText As TextBox
              )
        MyBase.New(vForm, vText)
        mForm = vForm

        ' The display tree gets the tree control, message and setting objects that the base
        ' constructor has already prepared.
        mDispTree = New AppMarkupDispTreeClass(mForm, Me, mTreeCtrl, mMsg, mSetting)

        ' Builds the three property columns once, so the grid has its layout before any tag node
        ' is shown.
        SetGridViewColumn(mForm.grdMarkupProperty)
        mFormIncrementalSearch = New FormIncrementalSearch
        SetColor()

        ' The property class works on the same grid and incremental-search form as this class and
        ' receives Me so it can call back into it.
        mPropertyClass = New AppMarkupPropertyClass(mForm, mForm.grdMarkupProperty, mFormIncrementalSearch, Me)
        mCssClassList = New AppCssClassListClass(Me)

        ' All custom menu items route their clicks to ContextMenu_Click through this one delegate,
        ' so ExecuteProc sees every command.
        mContextMenuClick = New BaseContextMenuClass.dClick(AddressOf ContextMenu_Click)
        mContextMenu = New AppMarkupMenuClass(mForm, Me, mTreeCtrl, mSetting, mForm.ImageList1)
        ' AddCustomMenu and SetMainMenu are reached through the interface the menu class
        ' implements.
        Dim vAppMenu As AppMenuInterface = mContextMenu
        vAppMenu.AddCustomMenu(mContextMenuClick)
        vAppMenu.SetMainMenu()
        ' The TreeView shows the ContextMenuStrip owned by the markup menu object, so DisplayMenu
        ' can fill it per node.
        mForm.TreeView1.ContextMenuStrip = CType(mContextMenu, BaseContextMenuClass).ContextMenuStrip

        ' Hooks up the tag-name box's key events for incremental search; Dispose removes the same
        ' three handlers.
        IdentTextAddHandler(mForm.txtTag)
        ' Fills mEmptyElement now when slash mode is off, so the table is ready for the first
        ' context menu and the first parse.
        SetEmptyElementStting()

    End Sub
    Public Overrides ReadOnly Property DispTree As AppDispTreeInterface
        Get
            Return mDispTree
        End Get
    End Property
    Public Overrides ReadOnly Property CssClassList As AppCssClassListClass
        Get
            Return mCssClassList
        End Get
    End Property

    ''' <summary>
    ''' Returns mEmptyElement itself, the table that the parser, the context menu and the write path
    ''' also use.
    ''' </summary>
    Public Overrides ReadOnly Property EmptyElement As Hashtable
        Get
            Return mEmptyElement
        End Get
    End Property

    ''' <summary>
    ''' Raised with a node's data before and after a panel edit. It adds one undo entry of kind
    ''' Change only when the content that matters for the node's type differs. For a TextType node
    ''' whose txtText changes from "a" to "ab", vChange becomes True and the before data is
    ''' recorded. Types not listed in the Select Case never produce an entry.
    ''' </summary>
    Private Sub mTreeCtrl_eComparePanel(ByVal vBeforeData As DataClass, ByVal vAfterData As DataClass) Handles mTreeCtrl.eComparePanel
        Try
            Dim vChange As Boolean = False

            ' The node type comes from the "Tag" value of the before data, and the same name is
            ' used to read both sides.
            Select Case vBeforeData.DataValue("Tag")
                Case "TagType", "VirtualTagType"
                    ' For tags the comparison covers the tag name, the empty-element check and
                    ' every grid cell, all folded into one string per side by GetTextOfAttribute.
                    If GetTextOfAttribute(vBeforeData, vBeforeData.DataValue("Tag")) <> GetTextOfAttribute(vAfterData, vBeforeData.DataValue("Tag")) Then
                        vChange = True
                    End If
                Case "ScriptType"
                    If vBeforeData.Thread("ScriptType").Thread("txtScript").DataValue("Text") <> vAfterData.Thread("ScriptType").Thread("txtScript").DataValue("Text") Then
                        vChange = True
                    End If
                Case "StyleType"
                    If vBeforeData.Thread("StyleType").Thread("txtStyle").DataValue("Text") <> vAfterData.Thread("StyleType").Thread("txtStyle").DataValue("Text") Then
                        vChange = True
                    End If
                Case "CommentType"
                    If vBeforeData.Thread("CommentType").Thread("txtComment").DataValue("Text") <> vAfterData.Thread("CommentType").Thread("txtComment").DataValue("Text") Then
                        vChange = True
                    End If
                Case "InnerScriptType"
                    If vBeforeData.Thread("InnerScriptType").Thread("txtInnerScript").DataValue("Text") <> vAfterData.Thread("InnerScriptType").Thread("txtInnerScript").DataValue("Text") Then
                        vChange = True
                    End If
                Case "TextType"
                    If vBeforeData.Thread("TextType").Thread("txtText").DataValue("Text") <> vAfterData.Thread("TextType").Thread("txtText").DataValue("Text") Then
                        vChange = True
                    End If
                Case "ExclamationType"
                    If vBeforeData.Thread("ExclamationType").Thread("txtExclamation").DataValue("Text") <> vAfterData.Thread("ExclamationType").Thread("txtExclamation").DataValue("Text") Then
                        vChange = True
                    End If
                Case "QuestionType"
                    If vBeforeData.Thread("QuestionType").Thread("txtQuestion").DataValue("Text") <> vAfterData.Thread("QuestionType").Thread("txtQuestion").DataValue("Text") Then
                        vChange = True
                    End If
                Case "ConditionalSectionType"
                    If vBeforeData.Thread("ConditionalSectionType").Thread("txtConditionalSection").DataValue("Text") <> vAfterData.Thread("ConditionalSectionType").Thread("txtConditionalSection").DataValue("Text") Then
                        vChange = True
                    End If
                Case Else
            End Select
            If vChange Then
                Dim vSave As New DataSaveLoadClass
                ' The undo entry is built from a clone of the before data after ReStructure(1),
                ' stored under the node's key path with no delete position.
                Dim vBeforeDataCopy As DataClass = vBeforeData.Clone
                vBeforeDataCopy.ReStructure(1)
                mUndo.AddData(AppUndoClass.eBehavior.Change, vBeforeDataCopy, vBeforeData.GetPathOfKey, AppUndoClass.eDeletePosition.None, "", "", False)
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Concatenates, in key order and with no separators, the tag text, the chkEmptyElement value
    ''' and cells "0", "1" and "2" of each grid row. The result is only used for an equal/unequal
    ''' test in the compare handler.
    ''' </summary>
    Private Function GetTextOfAttribute(ByVal vData As DataClass, ByVal vName As String)
        Dim vSB As New StringBuilder
        With vData.Thread(vName)
            vSB.Append(.Thread("txtTag").DataValue("Text"))
            vSB.Append(.Thread("chkEmptyElement").DataValue("Checked"))
            With .Thread("grdMarkupProperty").Thread("List")
                For Each vKey As String In .Key
                    With .Thread(vKey)
                        vSB.Append(.DataValue("0"))
                        vSB.Append(.DataValue("1"))
                        vSB.Append(.DataValue("2"))
                    End With
                Next
            End With
        End With
        Return vSB.ToString
    End Function
    ''' <summary>
    ''' Each colour comes from a named entry of the display tree's colour settings. The tree
    ''' background, the top node, the grid background and the text box of every non-tag node type
    ''' are covered, so calling this again after a setting change recolours them all.
    ''' </summary>
    Public Overrides Sub SetColor()
        With mForm
            .TreeView1.BackColor = mDispTree.GetColorInSettingType("ツリーの背景")
            ' The top node is looked up by its "\\Top" path, the same path PasteSourceSub falls
            ' back to.
            mTreeCtrl.GetNode("\\Top").ForeColor = mDispTree.GetColorInSettingType("ツリーのトップノード")
            .grdMarkupProperty.BackgroundColor = mDispTree.GetColorInSettingType("グリッドの背景")
            With .txtText
                .ForeColor = mDispTree.GetColorInSettingType("テキストの文字")
                .BackColor = mDispTree.GetColorInSettingType("テキストの背景")
            End With
            With .txtComment
                .ForeColor = mDispTree.GetColorInSettingType("コメントの文字")
                .BackColor = mDispTree.GetColorInSettingType("コメントの背景")
            End With
            With .txtStyle
                .ForeColor = mDispTree.GetColorInSettingType("スタイルの文字")
                .BackColor = mDispTree.GetColorInSettingType("スタイルの背景")
            End With
            With .txtScript
                .ForeColor = mDispTree.GetColorInSettingType("スクリプトの文字")
                .BackColor = mDispTree.GetColorInSettingType("スクリプトの背景")
            End With
            With .txtExclamation
                .ForeColor = mDispTree.GetColorInSettingType("!宣言の文字")
                .BackColor = mDispTree.GetColorInSettingType("!宣言の背景")
            End With
            With .txtQuestion
                .ForeColor = mDispTree.GetColorInSettingType("?宣言の文字")
                .BackColor = mDispTree.GetColorInSettingType("?宣言の背景")
            End With
            With .txtConditionalSection
                .ForeColor = mDispTree.GetColorInSettingType("条件セクションの文字")
                .BackColor = mDispTree.GetColorInSettingType("条件セクションの背景")
            End With
            With .txtInnerScript
                .ForeColor = mDispTree.GetColorInSettingType("ASP,PHPの文字")
                .BackColor = mDispTree.GetColorInSettingType("ASP,PHPの背景")
            End With
        End With
    End Sub
    ''' <summary>
    ''' Resets the panel for the node type named in vName before that node's data is loaded into it.
    ''' Unknown names do nothing, and any exception is reported through ErrorMessage instead of
    ''' reaching the tree control.
    ''' </summary>
    Private Sub mTreeCtrl_eInitializePanel(ByVal vName As String, vNode As TreeNode) Handles mTreeCtrl.eInitializePanel
        Try
            Select Case vName
                Case "TopType"
                    InitializeControlOnTopType(vNode)
                Case "TagType", "VirtualTagType"
                    '                       HTMLタグ用のコントロールを初期化する。
                    InitializeControlOnTagType(vNode)
                Case "CommentType"
                    '                       コメント用のコントロールを初期化する。
                    InitializeControlOnCommentType(vNode)
                Case "InnerScriptType"
                    '                       埋め込みスクリプト用のコントロールを初期化する。
                    InitializeControlOnInnerScriptType(vNode)
                Case "TextType"
                    '                       テキスト用のコントロールを初期化する。
                    InitializeControlOnTextType(vNode)
                Case "ScriptType"
                    '                       スクリプト用のコントロールを初期化する。
                    InitializeControlOnScriptType(vNode)
                Case "StyleType"
                    '                       スタイル用のコントロールを初期化する。
                    InitializeControlOnStyleType(vNode)
                Case "ExclamationType"
                    '                       !宣言用のコントロールを初期化する。
                    InitializeControlOnExclamationType(vNode)
                Case "QuestionType"
                    '                       ?宣言用のコントロールを初期化する。
                    InitializeControlOnQuestionType(vNode)
                Case "ConditionalSectionType"
                    '                       条件セクション用のコントロールを初期化する。
                    InitializeControlOnConditionalSectionType(vNode)
                Case Else
            End Select
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The top node's panel shows the path of the open file; LoadSource and SaveSub keep
    ''' mOpenFilePath current.
    ''' </summary>
    Private Sub InitializeControlOnTopType(ByRef vNode As TreeNode)
        mForm.lblPath.Text = mOpenFilePath
    End Sub
    ''' <summary>
    ''' Rebuilds the property grid from scratch for a tag or virtual-tag node and resets the
    ''' empty-element check box.
    ''' </summary>
    Private Sub InitializeControlOnTagType(ByRef vNode As TreeNode)
        With mForm
            ' The form's UpdateGrid flag is True while the columns are rebuilt, and the caller's
            ' value is put back afterwards.
            Dim vUpdateGrid As Boolean = .UpdateGrid
            .UpdateGrid = True
            ' Mono keeps a "new row being edited" state through Columns.Clear when the current
            ' cell sits in the new row; the grid then makes no new row and drops its last row.
            .grdMarkupProperty.CancelEdit()
            .grdMarkupProperty.Columns.Clear()
            SetGridViewColumn(.grdMarkupProperty)
            .UpdateGrid = vUpdateGrid
            ' The box is reset before the node's saved value is loaded, and it can only be changed
            ' in slash mode. In the other mode the name table decides instead of the box, as
            ' isEmptyElementByNode shows.
            .chkEmptyElement.Checked = False
            If GetEmptyElementSlashMode() Then
                .chkEmptyElement.Enabled = True
            Else
                .chkEmptyElement.Enabled = False
            End If
        End With

    End Sub
    ''' <summary>
    ''' The simple node types hold one text box each, so initialising them means emptying that box.
    ''' </summary>
    Private Sub InitializeControlOnCommentType(ByRef vNode As TreeNode)
        mForm.txtComment.Text = ""
    End Sub
    Private Sub InitializeControlOnInnerScriptType(ByRef vNode As TreeNode)
        mForm.txtInnerScript.Text = ""
    End Sub
    Private Sub InitializeControlOnTextType(ByRef vNode As TreeNode)
        mForm.txtText.Text = ""
    End Sub
    Private Sub InitializeControlOnScriptType(ByRef vNode As TreeNode)
        mForm.txtScript.Text = ""
    End Sub
    Private Sub InitializeControlOnStyleType(ByRef vNode As TreeNode)
        mForm.txtStyle.Text = ""
    End Sub
    Private Sub InitializeControlOnExclamationType(ByRef vNode As TreeNode)
        mForm.txtExclamation.Text = ""
    End Sub
    Private Sub InitializeControlOnQuestionType(ByRef vNode As TreeNode)
        mForm.txtQuestion.Text = ""
    End Sub
    Private Sub InitializeControlOnConditionalSectionType(ByRef vNode As TreeNode)
        mForm.txtConditionalSection.Text = ""
    End Sub
    ''' <summary>
    ''' Clears and recreates the three property columns. SaveFile reads a row's cells "0", "1" and
    ''' "2" as name, value and empty-value flag, which is the order in which the columns are added
    ''' here.
    ''' </summary>
    Public Overrides Sub SetGridViewColumn(ByVal vGridView As DataGridView)

        With vGridView
            .Columns.Clear()
            ' With AutoGenerateColumns off, binding data to the grid cannot add columns beyond
            ' these three.
            .AutoGenerateColumns = False
            'プロパティ名
            Dim vPropertyName As New DataGridViewMyColumn
            vPropertyName.Name = "PropertyName"
            vPropertyName.HeaderText = "属性名"
            .Columns.Add(vPropertyName)

            '値
            Dim vPropertyValue As DataGridViewTextBoxColumn
            vPropertyValue = New DataGridViewMyColumn
            vPropertyValue.Name = "PropertyValue"
            vPropertyValue.HeaderText = "値"
            vPropertyValue.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            .Columns.Add(vPropertyValue)

            '空の値
            Dim vPropertyValueType As New DataGridViewCheckBoxColumn
            vPropertyValueType.Name = "PropertyValueType"
            vPropertyValueType.HeaderText = "空の値"
            .Columns.Add(vPropertyValueType)

            ' Even and odd row colours come from the colour settings, like the rest of SetColor.
            .RowsDefaultCellStyle.BackColor = mDispTree.GetColorInSettingType("グリッドの偶数行")
            .AlternatingRowsDefaultCellStyle.BackColor = mDispTree.GetColorInSettingType("グリッドの奇数行")
        End With
    End Sub
    ''' <summary>
    ''' Reads a file, parses it and rebuilds the whole tree. Returns False when parsing throws: the
    ''' old tree stays, the toolbar setting name goes back to what it was and the open path is
    ''' cleared. After a successful load, vSelectedNode is reselected if it can be, otherwise the
    ''' first root node.
    ''' </summary>
    Public Overrides Function LoadSource(ByVal vFileName As String, ByVal vSelectedNode As TreeNode) As Boolean
        'ファイルを読み込む。

        Dim vResult As Boolean

        ' DoEvents lets the status message and the cleared progress bar paint before the blocking
        ' read.
        mMsg.MessageOut("読み込み中...", "SBar")
        mMsg.Clear("プログレスバー")
        Application.DoEvents()

        ' Undo history is cleared before the file is read, so it is gone even when the parse
        ' fails.
        mUndo.Clear()

        Dim vFst As New FileStreamClass
        ' The encoding is detected from the file itself, with mBom passed along, and is only
        ' stored in mEncoding after a successful load.
        vFst.Encoding = EncodingAnalyzer.Analyze(vFileName, mBom)
        vFst.ReadToEnd(vFileName)
        ' The line-break style of the text read is kept in mNewLine, and SaveSub passes it to the
        ' writer so a save reproduces it.
        mNewLine = vFst.GetNewLineType(CStr(vFst.Data(0)))
        ' Kept so the failure branch can restore the toolbar's setting name after
        ' SelectSettingType has looked at the text and file name.
        Dim vSelectedSetting As String = mForm.ToolStripWriteSetting.Text
        SelectSettingType(vFst.Data(0), vFileName)
        ' The tokenizer is built on the whole file text, and SetStOptions then switches on only
        ' the features the setting enables.
        Dim vSt As New StringTokenizerOfHtmlClass(vFst.Data(0))
        SetStOptions(vSt)
        ' In slash mode the delegate stays Nothing and the parser decides empty elements by the
        ' slash. Otherwise it gets the isEmptyElement callback along with the name table.
        Dim vIsEmptyElement As ParseOfHtmlClass.DelegateisEmptyElement = Nothing
        Dim vEmptyElementSlash As Boolean = SetEmptyElementStting()
        If vEmptyElementSlash = False Then
            vIsEmptyElement = AddressOf isEmptyElement
        End If
        Dim vP As New ParseOfHtmlClass(vSt, vIsEmptyElement, mEmptyElement, vEmptyElementSlash)
        ' The parser's own NoEditTag table is filled before Entry runs, so no-edit regions are
        ' recognised while parsing.
        SetNoEditTagList(mForm.ToolStripWriteSetting.Text, vP.NoEditTag)
        ' Set before the parse because DispTree receives it. The failure branch resets it to "".
        mOpenFilePath = vFileName
        Try
            ' Any exception from the parser is shown and turns into a failed load; the tree has
            ' not been touched yet at that point.
            vP.Entry()
            vResult = True
        Catch ex As Exception
            ErrorMessage(ex)
            vResult = False
        End Try

        If vResult Then

            With mForm.TreeView1
                ' The TreeView is hidden and put in BeginUpdate while it is rebuilt, so it does
                ' not repaint for every added node.
                .Visible = False
                .BeginUpdate()

                .Nodes.Clear()
                ' The old node data is dropped together with the old nodes, so mSetting only ever
                ' holds the current document.
                mSetting.Clear()
                ' Cleared so that no panel key left over from the old tree is remembered.
                mTreeCtrl.PreviousPanelFullPathKey = ""
                ' The progress bar's maximum is the tokenizer's line count.
                mMsg.SetMax("プログレスバー", vSt.LineCount)
                ' Raised across the rebuild and lowered at the end; ExecuteProc raises the same
                ' flag around node creation.
                mLoadSourceNow = True
                mTreeCtrl.ResetNodeNo()
                mDispTree.DispTreeBeforeProc()
                ' Builds the new tree from the parser's data under the root node collection,
                ' titled with the file path.
                mDispTree.DispTree(mOpenFilePath, vP.Data, .Nodes, Nothing, True)
                .EndUpdate()
                .SelectedNode = vSelectedNode

                ' If vSelectedNode does not end up selected, for example because it is
                ' Nothing or a node of the cleared tree (Mono keeps such a node as selected),
                ' the first root node is selected instead.
                If Not .SelectedNode Is vSelectedNode OrElse .SelectedNode.TreeView Is Nothing Then
                    .SelectedNode = .Nodes(0)
                End If
                ' Expands everything under the selection, then CollapseNodeSpecified closes again
                ' the nodes the display tree picks.
                mTreeCtrl.ExpandAllNode(.SelectedNode)

                mDispTree.CollapseNodeSpecified(.SelectedNode)

                .SelectedNode.EnsureVisible()
                .Visible = True
                mLoadSourceNow = False
                ' Save uses this encoding to write the file back the way it was read.
                mEncoding = vFst.Encoding
            End With
        Else
            'キャンセルされたのと同じこと。
            mForm.ToolStripWriteSetting.Text = vSelectedSetting
            mOpenFilePath = ""
        End If
        mMsg.Clear("プログレスバー")
        mMsg.MessageOut("", "SBar")
        ' The node count includes subtrees, because GetNodeCount is passed True.
        mMsg.MessageOut(mForm.TreeView1.GetNodeCount(True) & "ノード", "NodeCount")
        Return vResult
    End Function
    ''' <summary>
    ''' Turns tokenizer features on for each checkbox whose stored value is exactly "True"; an
    ''' unchecked box leaves the tokenizer's default. When ExistsSettingType returns an empty name,
    ''' or the setting list path is missing, no option is touched.
    ''' </summary>
    Public Sub SetStOptions(ByVal vSt As StringTokenizerOfHtmlClass)
        Dim vSelectedSettingName As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        If vSelectedSettingName.Length > 0 AndAlso gConfig.ExistsOfPath("\Home\Markup\SettingTypeList\") Then
            Dim vSetting As DataClass = gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSelectedSettingName)
            With vSetting.Thread("SettingTypeType")
                If .Thread("chkMarkupScript").DataValue("Checked") = "True" Then
                    vSt.EnableScript = True
                End If

                If .Thread("chkMarkupStyle").DataValue("Checked") = "True" Then
                    vSt.EnableStyle = True
                End If

                If .Thread("chkMarkupAsp").DataValue("Checked") = "True" Then
                    vSt.EnableAsp = True
                End If

                If .Thread("chkMarkupPhp").DataValue("Checked") = "True" Then
                    vSt.EnablePhp = True
                End If
                If .Thread("chkMarkupExclamation").DataValue("Checked") = "True" Then
                    vSt.EnableExclamation = True
                End If
                If .Thread("chkMarkupQuestion").DataValue("Checked") = "True" Then
                    vSt.EnableQuestion = True
                End If
                If .Thread("chkMarkupConditionalSelction").DataValue("Checked") = "True" Then
                    vSt.EnableConditionalSection = True
                End If

            End With
            ' Virtual tags are recognised only when enabled, and then with the marker text the
            ' setting stores; SaveFile writes the same marker back.
            With vSetting.Thread("WriteSetting").Thread("WriteSettingType")
                If .Thread("chkVirtualTag").DataValue("Checked") = "True" Then
                    vSt.EnableVirtualTag = True
                    vSt.VirtualTagStr = .Thread("txtVirtualTag").DataValue("Text")
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the named control is checked in either the SettingTypeType section or the
    ''' WriteSettingType section. Returns False when no setting is selected, the list path is
    ''' missing, or neither section has that control.
    ''' </summary>
    Public Function GetMarkupItemEnabled(ByVal vControlName As String) As Boolean
        Dim vSelectedSettingName As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        Dim vEnabled As Boolean = False
        If vSelectedSettingName.Length > 0 AndAlso gConfig.ExistsOfPath("\Home\Markup\SettingTypeList\") Then
            Dim vSetting As DataClass = gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSelectedSettingName)
            With vSetting.Thread("SettingTypeType")
                If .Exists(vControlName) Then
                    If .Thread(vControlName).DataValue("Checked") = "True" Then
                        vEnabled = True
                    End If
                End If
            End With
            With vSetting.Thread("WriteSetting").Thread("WriteSettingType")
                If .Exists(vControlName) Then
                    If .Thread(vControlName).DataValue("Checked") = "True" Then
                        vEnabled = True
                    End If
                End If
            End With
        End If
        Return vEnabled
    End Function
    ''' <summary>
    ''' Returns the WriteSettingType section of the selected setting, or Nothing when no setting is
    ''' selected or the list is missing. SaveFile checks for Nothing before reading the virtual-tag
    ''' marker.
    ''' </summary>
    Public Function GetWriteSetting() As DataClass
        Dim vSelectedSettingName As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        If vSelectedSettingName.Length > 0 AndAlso gConfig.ExistsOfPath("\Home\Markup\SettingTypeList\") Then
            Return gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSelectedSettingName).Thread("WriteSetting").Thread("WriteSettingType")
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same lookup as GetWriteSetting but for the TreeSettingType section; returns Nothing under
    ''' the same conditions.
    ''' </summary>
    Public Function GetTreeSetting() As DataClass
        Dim vSelectedSettingName As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        If vSelectedSettingName.Length > 0 AndAlso gConfig.ExistsOfPath("\Home\Markup\SettingTypeList\") Then
            Return gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSelectedSettingName).Thread("TreeSetting").Thread("TreeSettingType")
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Rebuilds vNoEditTagList from the comma-separated txtNoEditTagList of the named setting,
    ''' storing each name with an empty value. The table is cleared first, so with no setting it
    ''' stays empty. A name listed twice makes Hashtable.Add throw.
    ''' </summary>
    Private Sub SetNoEditTagList(ByVal vSelectedSetting As String, ByVal vNoEditTagList As Hashtable)
        Dim vSelectedSettingName As String = ExistsSettingType(vSelectedSetting)
        vNoEditTagList.Clear()
        If vSelectedSettingName.Length > 0 AndAlso gConfig.ExistsOfPath("\Home\Markup\SettingTypeList\") Then
            With gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSelectedSettingName).Thread("WriteSetting").Thread("WriteSettingType").Thread("txtNoEditTagList")
                Dim vSpl As DataClass = New SplitClass().SplitD(.DataValue("Text"), ",")
                For Each vKey As String In vSpl.Key
                    vNoEditTagList.Add(vSpl.DataValue(vKey), "")
                Next

            End With
        End If
    End Sub
    ''' <summary>
    ''' Fills the menu for the clicked node using the current empty-element table; a click with no
    ''' node shows nothing new.
    ''' </summary>
    Public Overrides Sub CreateContextMenu(ByVal vTreeNode As System.Windows.Forms.TreeNode)
        If Not vTreeNode Is Nothing Then
            mContextMenu.DisplayMenu(vTreeNode, mEmptyElement)
        End If

    End Sub
    ''' <summary>
    ''' Reads Name and Tag late-bound from the menu item that raised the click. The Tag string is
    ''' the command key ExecuteProc dispatches on.
    ''' </summary>
    Private Sub ContextMenu_Click(sender As Object, e As EventArgs)
        Try
            ExecuteProc(sender.name, sender.tag, sender)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs one context-menu command on mContextMenu.TreeNode. The clicked item stays disabled
    ''' until its branch calls MenuEnabled. The current node's panel is saved first, so pending
    ''' edits are in mSetting before the tree changes.
    ''' </summary>
    Public Overrides Sub ExecuteProc(vName As String, vTag As String, ByVal vMenuSender As Object)
        Try
            'メニュー処理実行中に別のメニューをクリックされるとマズいため、実行中は全てのメニューをEnabled=Falseにする。
            CType(vMenuSender, ToolStripMenuItem).Enabled = False
            mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
            Select Case vTag
                ' Plain Insert adds the new tag as the last child of the context node. Prev and
                ' Next insert among its siblings at the node's index or the index plus one. With
                ' the context node at index 2, PrevInsert puts the new node at 2, ahead of it, and
                ' NextInsert at 3, right after it. The Prev and Next forms need a context node
                ' that has a parent.
                Case "Insert", "PrevInsert", "NextInsert", "VirtualTagInsert", "PrevVirtualTagInsert", "NextVirtualTagInsert"
                    Dim vTagType As String
                    ' Any of the three VirtualTag commands creates a virtual-tag node; the rest
                    ' create an ordinary HTML tag.
                    If vTag.IndexOf("VirtualTag") >= 0 Then
                        vTagType = "VirtualTag"
                    Else
                        vTagType = "HtmlTag"
                    End If
                    ' The flag is up only while the node is created and selected, and it is
                    ' lowered before SaveAndShowNodeAndPanel shows the new node's panel.
                    mLoadSourceNow = True
                    If vTag = "Insert" OrElse vTag = "VirtualTagInsert" Then
                        mForm.TreeView1.SelectedNode = mTreeCtrl.AddNode(mContextMenu.TreeNode.Nodes, vTagType, "NewTag", vTagType)
                    Else
                        Dim vOffset As Integer = 0
                        If vTag = "NextInsert" OrElse vTag = "NextVirtualTagInsert" Then
                            vOffset = 1
                        End If
                        mForm.TreeView1.SelectedNode = mTreeCtrl.InsertNode(mContextMenu.TreeNode.Index + vOffset, mContextMenu.TreeNode.Parent.Nodes, vTagType, "NewTag", vTagType)
                    End If
                    MenuEnabled(vMenuSender, True)

                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    ' The placeholder name is written into the panel after it is shown, and then
                    ' InsertNodeSub runs.
                    mForm.txtTag.Text = "NewTag"
                    InsertNodeSub()
                    ' When the tree setting asks for it, focus moves to the new node's text with
                    ' the text selected, so typing replaces the placeholder.
                    If GetTreeSetting().Thread("chkTreeInsertFocus").DataValue("Checked") = "True" Then
                        With mForm.txtTag
                            .SelectAll()
                            .Focus()
                        End With

                    End If
                ' Same child, before and after placement rules as tag insertion, for a comment
                ' node with placeholder text.
                Case "CommentInsert", "PrevCommentInsert", "NextCommentInsert"
                    mLoadSourceNow = True
                    If vTag = "CommentInsert" Then
                        mForm.TreeView1.SelectedNode = mTreeCtrl.AddNode(mContextMenu.TreeNode.Nodes, "Comment", "コメント", "Comment")
                    Else
                        Dim vOffset As Integer = 0
                        If vTag = "NextCommentInsert" Then
                            vOffset = 1
                        End If
                        mForm.TreeView1.SelectedNode = mTreeCtrl.InsertNode(mContextMenu.TreeNode.Index + vOffset, mContextMenu.TreeNode.Parent.Nodes, "Comment", "コメント", "Comment")
                    End If
                    MenuEnabled(vMenuSender, True)
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    mForm.txtComment.Text = "コメント"
                    InsertNodeSub()
                    If GetTreeSetting().Thread("chkTreeInsertFocus").DataValue("Checked") = "True" Then
                        With mForm.txtComment
                            .SelectAll()
                            .Focus()
                        End With
                    End If

                ' ASP and PHP share the InnerScript node type and differ only in the placeholder
                ' and label.
                Case "ASPInsert", "PrevASPInsert", "NextASPInsert", "PHPInsert", "PrevPHPInsert", "NextPHPInsert"
                    mLoadSourceNow = True
                    If vTag = "ASPInsert" Or vTag = "PHPInsert" Then
                        mForm.TreeView1.SelectedNode = mTreeCtrl.AddNode(mContextMenu.TreeNode.Nodes, "InnerScript", "埋め込みスクリプト", "InnerScript")
                    Else
                        Dim vOffset As Integer = 0
                        If vTag = "NextASPInsert" OrElse vTag = "NextPHPInsert" Then
                            vOffset = 1
                        End If
                        mForm.TreeView1.SelectedNode = mTreeCtrl.InsertNode(mContextMenu.TreeNode.Index + vOffset, mContextMenu.TreeNode.Parent.Nodes, "InnerScript", "埋め込みスクリプト", "InnerScript")
                    End If
                    MenuEnabled(vMenuSender, True)
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    If vTag = "ASPInsert" Or vTag = "PrevASPInsert" Or vTag = "NextASPInsert" Then
                        mForm.txtInnerScript.Text = "'ASP"
                        ' The label text set here is what SaveFile and GetTagString read back to
                        ' choose "%" or "?" as delimiters.
                        mForm.lblInnerScript.Text = "ASP"
                    ElseIf vTag = "PHPInsert" Or vTag = "PrevPHPInsert" Or vTag = "NextPHPInsert" Then
                        mForm.txtInnerScript.Text = "#PHP"
                        mForm.lblInnerScript.Text = "PHP"
                    End If
                    InsertNodeSub()
                    If GetTreeSetting().Thread("chkTreeInsertFocus").DataValue("Checked") = "True" Then
                        With mForm.txtInnerScript
                            .SelectAll()
                            .Focus()
                        End With
                    End If

                ' Same placement rules for a text node with placeholder text.
                Case "TextInsert", "PrevTextInsert", "NextTextInsert"
                    mLoadSourceNow = True
                    If vTag = "TextInsert" Then
                        mForm.TreeView1.SelectedNode = mTreeCtrl.AddNode(mContextMenu.TreeNode.Nodes, "HtmlText", "テキスト", "HtmlText")
                    Else
                        Dim vOffset As Integer = 0
                        If vTag = "NextTextInsert" Then
                            vOffset = 1
                        End If
                        mForm.TreeView1.SelectedNode = mTreeCtrl.InsertNode(mContextMenu.TreeNode.Index + vOffset, mContextMenu.TreeNode.Parent.Nodes, "HtmlText", "テキスト", "HtmlText")
                    End If
                    MenuEnabled(vMenuSender, True)
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    mForm.txtText.Text = "テキスト"
                    InsertNodeSub()
                    If GetTreeSetting().Thread("chkTreeInsertFocus").DataValue("Checked") = "True" Then
                        With mForm.txtText
                            .SelectAll()
                            .Focus()
                        End With
                    End If

                ' Script and style nodes can only be added as the last child of the context node;
                ' they have no before or after form.
                Case "ScriptInsert"
                    mLoadSourceNow = True
                    mForm.TreeView1.SelectedNode = mTreeCtrl.AddNode(mContextMenu.TreeNode.Nodes, "Script", "", "Script")
                    MenuEnabled(vMenuSender, True)
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    mForm.txtScript.Text = ""
                    InsertNodeSub()
                    If GetTreeSetting().Thread("chkTreeInsertFocus").DataValue("Checked") = "True" Then
                        With mForm.txtScript
                            .SelectAll()
                            .Focus()
                        End With
                    End If

                Case "StyleInsert"
                    mLoadSourceNow = True
                    mForm.TreeView1.SelectedNode = mTreeCtrl.AddNode(mContextMenu.TreeNode.Nodes, "Style", "", "Style")
                    MenuEnabled(vMenuSender, True)
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    mForm.txtStyle.Text = ""
                    InsertNodeSub()
                    If GetTreeSetting().Thread("chkTreeInsertFocus").DataValue("Checked") = "True" Then
                        With mForm.txtStyle
                            .SelectAll()
                            .Focus()
                        End With
                    End If

                ' The !-declaration, ?-declaration and conditional-section inserts follow the same
                ' three placement forms with an empty text box.
                Case "ExclamationInsert", "PrevExclamationInsert", "NextExclamationInsert"
                    mLoadSourceNow = True
                    If vTag = "ExclamationInsert" Then
                        mForm.TreeView1.SelectedNode = mTreeCtrl.AddNode(mContextMenu.TreeNode.Nodes, "Exclamation", "", "Exclamation")
                    Else
                        Dim vOffset As Integer = 0
                        If vTag = "NextExclamationInsert" Then
                            vOffset = 1
                        End If
                        mForm.TreeView1.SelectedNode = mTreeCtrl.InsertNode(mContextMenu.TreeNode.Index + vOffset, mContextMenu.TreeNode.Parent.Nodes, "Exclamation", "", "Exclamation")

                    End If
                    MenuEnabled(vMenuSender, True)
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    mForm.txtExclamation.Text = ""
                    InsertNodeSub()
                    If GetTreeSetting().Thread("chkTreeInsertFocus").DataValue("Checked") = "True" Then
                        With mForm.txtExclamation
                            .SelectAll()
                            .Focus()
                        End With
                    End If

                Case "QuestionInsert", "PrevQuestionInsert", "NextQuestionInsert"
                    mLoadSourceNow = True
                    If vTag = "QuestionInsert" Then
                        mForm.TreeView1.SelectedNode = mTreeCtrl.AddNode(mContextMenu.TreeNode.Nodes, "Question", "", "Question")
                    Else
                        Dim vOffset As Integer = 0
                        If vTag = "NextQuestionInsert" Then
                            vOffset = 1
                        End If
                        mForm.TreeView1.SelectedNode = mTreeCtrl.InsertNode(mContextMenu.TreeNode.Index + vOffset, mContextMenu.TreeNode.Parent.Nodes, "Question", "", "Question")
                    End If
                    MenuEnabled(vMenuSender, True)
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    mForm.txtQuestion.Text = ""
                    InsertNodeSub()
                    If GetTreeSetting().Thread("chkTreeInsertFocus").DataValue("Checked") = "True" Then
                        With mForm.txtQuestion
                            .SelectAll()
                            .Focus()
                        End With
                    End If

                Case "ConditionalSectionInsert", "PrevConditionalSectionInsert", "NextConditionalSectionInsert"
                    mLoadSourceNow = True
                    If vTag = "ConditionalSectionInsert" Then
                        mForm.TreeView1.SelectedNode = mTreeCtrl.AddNode(mContextMenu.TreeNode.Nodes, "ConditionalSection", "", "ConditionalSection")
                    Else
                        Dim vOffset As Integer = 0
                        If vTag = "NextConditionalSectionInsert" Then
                            vOffset = 1
                        End If
                        mForm.TreeView1.SelectedNode = mTreeCtrl.InsertNode(mContextMenu.TreeNode.Index + vOffset, mContextMenu.TreeNode.Parent.Nodes, "ConditionalSection", "", "ConditionalSection")
                    End If
                    MenuEnabled(vMenuSender, True)
                    mLoadSourceNow = False
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    mForm.txtConditionalSection.Text = ""
                    InsertNodeSub()
                    If GetTreeSetting().Thread("chkTreeInsertFocus").DataValue("Checked") = "True" Then
                        With mForm.txtConditionalSection
                            .SelectAll()
                            .Focus()
                        End With
                    End If

                Case "Undo"
                    DoUndo()
                    MenuEnabled(vMenuSender, True)
                ' The undo data is recorded while the node still exists, and only then is the node
                ' removed.
                Case "Delete"
                    SetUndoDataOfDelete(AppUndoClass.eBehavior.Delete, mContextMenu.TreeNode)
                    DeleteNode(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender, True)
                ' Uses the DeleteChecked undo kind on the context node, then removes only the
                ' checked nodes below it.
                Case "DeleteOnlyChecked"
                    '                           チェックしたノードのみ削除
                    SetUndoDataOfDelete(AppUndoClass.eBehavior.DeleteChecked, mContextMenu.TreeNode)
                    DeleteOnlyChecked(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender, True)
                ' Copies the node's markup first. An empty result clears the clipboard instead of
                ' leaving older content there. The node is then deleted with undo data, exactly as
                ' in Delete.
                Case "Cut"
                    Dim vSource As String = CopySource(mContextMenu.TreeNode, enumSaveFileCheckMode.None)
                    If vSource.Length > 0 Then
                        System.Windows.Forms.Clipboard.SetText(vSource)
                    Else
                        System.Windows.Forms.Clipboard.Clear()
                    End If

                    SetUndoDataOfDelete(AppUndoClass.eBehavior.Delete, mContextMenu.TreeNode)
                    DeleteNode(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender, True)
                Case "CutOnlyChecked"
                    CutOnlyChecked(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender, True)
                ' Saves the context node's panel, moves the selection to its parent and saves that
                ' panel too, then cuts the checked nodes under the parent. The flag is up only
                ' during the selection change.
                Case "ParentCutOnlyChecked"
                    mLoadSourceNow = True
                    mForm.SaveAndShowNodeAndPanel(mContextMenu.TreeNode)
                    mForm.TreeView1.SelectedNode = mContextMenu.TreeNode.Parent
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    mLoadSourceNow = False
                    CutOnlyChecked(mForm.TreeView1.SelectedNode)
                    MenuEnabled(vMenuSender, True)

                ' Copying writes the node's subtree as text through CopySource without changing
                ' the tree; an empty result clears the clipboard.
                Case "Copy"
                    Dim vSource As String = CopySource(mContextMenu.TreeNode, enumSaveFileCheckMode.None)
                    If vSource.Length > 0 Then
                        System.Windows.Forms.Clipboard.SetText(vSource)
                    Else
                        System.Windows.Forms.Clipboard.Clear()
                    End If

                    MenuEnabled(vMenuSender, True)
                Case "CopyOnlyChecked"
                    '                           コピーを選択
                    CopyOnlyChecked(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender, True)
                ' Same parent step as ParentCutOnlyChecked, followed by copying the checked nodes
                ' under the parent.
                Case "ParentCopyOnlyChecked"
                    mLoadSourceNow = True
                    mForm.SaveAndShowNodeAndPanel(mContextMenu.TreeNode)
                    mForm.TreeView1.SelectedNode = mContextMenu.TreeNode.Parent
                    mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
                    mLoadSourceNow = False

                    CopyOnlyChecked(mForm.TreeView1.SelectedNode)
                    MenuEnabled(vMenuSender, True)
                ' With no text on the clipboard the command only re-enables the item and rebuilds
                ' the menu. Otherwise undo data is recorded for the context node and the text is
                ' parsed and added under it.
                Case "Paste"
                    If System.Windows.Forms.Clipboard.ContainsText = False Then
                        MenuEnabled(vMenuSender, True)
                        CreateContextMenu(mContextMenu.TreeNode)
                        Exit Sub

                    End If
                    SetUndoDataOfDelete(AppUndoClass.eBehavior.DeleteChecked, mContextMenu.TreeNode)
                    PasteSource(mContextMenu.TreeNode, System.Windows.Forms.Clipboard.GetText())
                    MenuEnabled(vMenuSender, True)
                    CreateContextMenu(mContextMenu.TreeNode)
                ' Pastes among the siblings at the context node's index, or one past it for
                ' NextPaste, under its parent, after the same clipboard check as Paste.
                Case "PrevPaste", "NextPaste"
                    If System.Windows.Forms.Clipboard.ContainsText = False Then
                        MenuEnabled(vMenuSender, True)
                        CreateContextMenu(mContextMenu.TreeNode)
                        Exit Sub

                    End If
                    SetUndoDataOfDelete(AppUndoClass.eBehavior.DeleteChecked, mContextMenu.TreeNode)
                    Dim vOffset As Integer = 0
                    If vTag = "NextPaste" Then
                        vOffset = 1
                    End If
                    InsertSourcePaste(mContextMenu.TreeNode.Index + vOffset, mContextMenu.TreeNode.Parent, System.Windows.Forms.Clipboard.GetText())
                    MenuEnabled(vMenuSender, True)
                    CreateContextMenu(mContextMenu.TreeNode)
                Case "AllCheck"
                    'すべてのノードにチェックを入れる。
                    CheckAllNode(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender, True)
                ' Checks the context node and the siblings after it, stopping at the first sibling
                ' that is already checked, which is checked as well. With siblings A, B, C
                ' (already checked) and D, starting at A: A, B and C get CheckAllNode and D is
                ' left alone. If no later sibling is checked, the walk runs to the last one.
                Case "NextAllCheck"
                    Dim vNext As TreeNode = mContextMenu.TreeNode
                    While Not vNext Is Nothing
                        mTreeCtrl.CheckAllNode(vNext)
                        vNext = vNext.NextNode
                        If Not vNext Is Nothing AndAlso vNext.Checked Then
                            mTreeCtrl.CheckAllNode(vNext)
                            Exit While
                        End If
                    End While
                    MenuEnabled(vMenuSender, True)
                Case "AllUnCheck"
                    'すべてのノードからチェックを削除する。
                    UnCheckAllNode(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender, True)
                Case "CheckCondition"
                    ShowSelect(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender, True)
                Case "Expand"
                    'すべてのノードを展開する。
                    mTreeCtrl.ExpandAllNode(mContextMenu.TreeNode)

                    MenuEnabled(vMenuSender, True)
                Case "Collapse"
                    'すべてのノードを閉じる。
                    mTreeCtrl.CollapseAllNode(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender, True)
                ' Undo data is recorded for the context node before NodeMove shifts the selection
                ' by -1 or +1, and the menu is rebuilt for the node's new position.
                Case "Up"
                    SetUndoDataOfDelete(AppUndoClass.eBehavior.DeleteChecked, mContextMenu.TreeNode)
                    NodeMove(-1)
                    MenuEnabled(vMenuSender, True)
                    CreateContextMenu(mContextMenu.TreeNode)
                Case "Down"
                    SetUndoDataOfDelete(AppUndoClass.eBehavior.DeleteChecked, mContextMenu.TreeNode)
                    NodeMove(1)
                    MenuEnabled(vMenuSender, True)
                    CreateContextMenu(mContextMenu.TreeNode)
                Case "AttributeEditor"
                    ShowAttributeEditor(mContextMenu.TreeNode)
                    MenuEnabled(vMenuSender, True)
                Case Else
            End Select


        Catch ex As Exception
            ' A branch can fail while the progress bar or status message is in use, so both are
            ' reset before the error is shown.
            mMsg.Clear("プログレスバー")
            mMsg.MessageOut("", "SBar")
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the markup of vTreeNode's subtree as a string. The tree and the node's open panel
    ''' are saved into mSetting first, then the write tables and stacks are reset as in SaveSub.
    ''' SaveFile starts at level 3, so GetIndent(0) leaves the copied node unindented and its
    ''' children one indent unit in.
    ''' </summary>
    Public Overrides Function CopySource(ByVal vTreeNode As TreeNode, ByVal vCheckMode As AppBaseApplicationClass.enumSaveFileCheckMode) As String
        Dim vFile As New TreeViewSaveLoadClass(mForm.TreeView1)
        vFile.TreeData = mSetting
        '       現在の状態をメモリに保存する。
        vFile.Save()
        mTreeCtrl.SavePanelOfSelectedNode(mForm, mSetting, vTreeNode)
        SetEmptyElementList(mForm.ToolStripWriteSetting.Text, mEmptyElement)
        SetNoEditTagList(mForm.ToolStripWriteSetting.Text, mNoEditTag)
        SetNeedEndSlashList()
        mNotIndent = False
        mNoEditTagFlag.Clear()
        mNotBreakStack.Clear()
        Return SaveFile(mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(vTreeNode)), 3, vCheckMode, True)
    End Function
    ''' <summary>
    ''' Parses vText and adds the result under vTreeNode, passing -1 as the index. The node returned
    ''' is also kept in mPasteNode.
    ''' </summary>
    Public Overrides Function PasteSource(ByVal vTreeNode As TreeNode, ByVal vText As String) As TreeNode
        mPasteNode = PasteSourceSub(-1, vTreeNode, vText)
        Return mPasteNode
    End Function
    ''' <summary>
    ''' Like PasteSource but passes a position among vTreeNode's children; ExecuteProc gives it the
    ''' parent and a sibling index.
    ''' </summary>
    Public Overrides Function InsertSourcePaste(ByVal vIndex As Integer, ByVal vTreeNode As TreeNode, ByVal vText As String, Optional ByVal vTopNodeName As String = "") As TreeNode
        mPasteNode = PasteSourceSub(vIndex, vTreeNode, vText)
        Return mPasteNode

    End Function
    ''' <summary>
    ''' Uses the same parse path as LoadSource, but the tree and mSetting are kept and the parsed
    ''' nodes are added under vTreeNode. When parsing throws, nothing changes and vTreeNode itself
    ''' is returned. Otherwise the pasted node is selected, or vTreeNode when DispTree returned
    ''' Nothing.
    ''' </summary>
    Private Function PasteSourceSub(ByVal vIndex As Integer, ByRef vTreeNode As TreeNode, ByVal vText As String) As TreeNode
        Dim vResult As Boolean
        Dim vPasteNode As TreeNode = vTreeNode
        mMsg.MessageOut("読み込み中...", "SBar")
        mMsg.Clear("プログレスバー")
        Application.DoEvents()
        '           テキストを解析するオブジェクトのインスタンス化
        Dim vSt As New StringTokenizerOfHtmlClass(vText)

        SetStOptions(vSt)


        Dim vIsEmptyElement As ParseOfHtmlClass.DelegateisEmptyElement = Nothing
        Dim vEmptyElementSlash As Boolean = SetEmptyElementStting()
        If vEmptyElementSlash = False Then
            vIsEmptyElement = AddressOf isEmptyElement
        End If

        Dim vP As New ParseOfHtmlClass(vSt, vIsEmptyElement, mEmptyElement, vEmptyElementSlash)
        SetNoEditTagList(mForm.ToolStripWriteSetting.Text, vP.NoEditTag)
        Try
            vP.Entry()
            vResult = True
        Catch ex As Exception
            ErrorMessage(ex)
            vResult = False
        End Try

        If vResult Then
            mMsg.SetMax("プログレスバー", vSt.LineCount)
            mForm.TreeView1.Visible = False
            mForm.TreeView1.BeginUpdate()
            mLoadSourceNow = True

            mDispTree.DispTreeBeforeProc()
            ' DispTree gets an empty title and vTreeNode as parent, so the parsed data becomes
            ' children of that node at vIndex.
            vPasteNode = mDispTree.DispTree("", vP.Data, vTreeNode.Nodes, vTreeNode, True, vIndex)
            mForm.TreeView1.EndUpdate()
            If vPasteNode Is Nothing Then
                mForm.TreeView1.SelectedNode = vTreeNode
            Else
                mForm.TreeView1.SelectedNode = vPasteNode
            End If

            ' Expanding starts from the selected node, or from the top node when nothing is
            ' selected.
            Dim vNextSelected As TreeNode = mTreeCtrl.GetNode("\\Top")
            If Not mForm.TreeView1.SelectedNode Is Nothing Then
                vNextSelected = mForm.TreeView1.SelectedNode
            End If
            mTreeCtrl.ExpandAllNode(vNextSelected)
            mDispTree.CollapseNodeSpecified(vNextSelected)

            mForm.TreeView1.Visible = True

            ' Shows the panel of the selected node with the flag still up; the flag is lowered
            ' after this.
            mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
            mForm.TreeView1.Focus()

            mLoadSourceNow = False
        End If
        mMsg.Clear("プログレスバー")
        mMsg.MessageOut("", "SBar")
        Return vPasteNode
    End Function
    ''' <summary>
    ''' True only when the selected setting's rdoEmptyElementSlash is "True". In that mode every
    ''' tag's own chkEmptyElement decides whether it is empty; otherwise the name table does. With
    ''' no setting, the function ends without a Return and so yields False, the Boolean default.
    ''' </summary>
    Public Function GetEmptyElementSlashMode() As Boolean
        Dim vSelectedSettingName As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        If vSelectedSettingName.Length > 0 AndAlso gConfig.ExistsOfPath("\Home\Markup\SettingTypeList\") Then
            If gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSelectedSettingName).Thread("WriteSetting").Thread("WriteSettingType").Thread("rdoEmptyElementSlash").DataValue("Checked") = "True" Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Rebuilds mNeedEndSlash from the selected setting's livEmptyElementList, keeping only items
    ''' whose EmptyElement sub-item is "有効". It is cleared first, so with no setting the table stays
    ''' empty and no start tag gets " /&gt;" from it.
    ''' </summary>
    Private Sub SetNeedEndSlashList()
        Dim vSelectedSettingName As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        mNeedEndSlash.Clear()
        If vSelectedSettingName.Length > 0 Then
            With gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSelectedSettingName).Thread("WriteSetting").Thread("WriteSettingType").Thread("livEmptyElementList").Thread("ListViewItem")
                For Each vKey As String In .Key
                    If .Thread(vKey).Thread("SubItem").DataValue("EmptyElement") = "有効" Then
                        mNeedEndSlash.Add(vKey, "")
                    End If
                Next
            End With
        End If
    End Sub
    ''' <summary>
    ''' Adds one entry to vData for each tag or virtual-tag node from the root down to vTreeNode,
    ''' keyed by the node's data path. The recursion runs before the node's own entry is added, so
    ''' ancestors come first. Nodes of other types add nothing but do not stop their ancestors.
    ''' </summary>
    Protected Overrides Sub GetNodePath(ByVal vTreeNode As TreeNode, ByVal vData As DataClass, Optional ByVal vClass As Boolean = False)
        '           再帰的なしゅだん。
        If Not vTreeNode.Parent Is Nothing Then
            GetNodePath(vTreeNode.Parent, vData, vClass)
        End If
        Dim vTagType As String
        '           現在の選択を取得する。
        With mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(vTreeNode))

            If .Exists("TagType") Then
                vTagType = "TagType"
            ElseIf .Exists("VirtualTagType") Then
                vTagType = "VirtualTagType"
            Else
                Exit Sub
            End If
            Dim vClassName As String = ""
            ' With vClass set, "id" and "class" attributes (name compared case-insensitively)
            ' become "I[…]" and "C[…]" tokens after the tag name. For example, div with id="main"
            ' and class="x" gives "div I[main] C[x]".
            If vClass Then
                Dim vClassData As New DataClass
                With .Thread(vTagType).Thread("grdMarkupProperty").Thread("List")
                    For Each vKey As String In .Key
                        With .Thread(vKey)
                            If .DataValue("0").ToUpper = "ID" Then
                                vClassData.AddData("I[" & .DataValue("1") & "]")
                            End If
                            If .DataValue("0").ToUpper = "CLASS" Then
                                vClassData.AddData("C[" & .DataValue("1") & "]")
                            End If
                        End With

                    Next
                End With
                vClassName = vClassData.GetAllDataValue(" ")
            End If
            With .Thread(vTagType).Thread("txtTag")
                If vClass Then
                    ' The key is the path of the node thread, two levels above txtTag, so every
                    ' entry points back at its node's data.
                    vData.AddData(.DataValue("Text") & " " & vClassName, .Parent.Parent.GetPathOfKey)
                Else
                    vData.AddData(.DataValue("Text"), .Parent.Parent.GetPathOfKey)
                End If
            End With
        End With
    End Sub

    ''' <summary>
    ''' Decides whether the node's element has no end tag. Nodes that are neither tags nor virtual
    ''' tags return True. In slash mode the node's own check box decides. Otherwise the tag name is
    ''' looked up in vEmptyElement.
    ''' </summary>
    Public Overrides Function isEmptyElementByNode(ByVal vTreeNode As TreeNode, ByRef vEmptyElement As Hashtable) As Boolean
        Dim vSave As New DataSaveLoadClass
        With mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(vTreeNode))
            If .Exists("TagType") Then
                If GetEmptyElementSlashMode() = True Then
                    If .Thread("TagType").Thread("chkEmptyElement").DataValue("Checked") = "True" Then
                        Return True
                    Else
                        Return False
                    End If
                Else

                    With .Thread("TagType").Thread("txtTag")
                        Return isEmptyElement(.DataValue("Text"), vEmptyElement)
                    End With
                End If
            ElseIf .Exists("VirtualTagType") Then
                If GetEmptyElementSlashMode() Then
                    If .Thread("VirtualTagType").Thread("chkEmptyElement").DataValue("Checked") = "True" Then
                        Return True
                    Else
                        Return False
                    End If
                Else

                    With .Thread("VirtualTagType").Thread("txtTag")
                        Return isEmptyElement(.DataValue("Text"), vEmptyElement)
                    End With
                End If
            Else
                Return True
            End If

        End With
    End Function

    ''' <summary>
    ''' A document that has never been saved or loaded goes through the Save As dialog with
    ''' Shift_JIS. Otherwise it is written back to the same path in the encoding it was loaded or
    ''' last saved in.
    ''' </summary>
    Public Overrides Function Save() As Boolean
        If mOpenFilePath = "" Then
            Return SaveAs(Encoding.GetEncoding("Shift_JIS"))
        Else
            Return SaveSub(mOpenFilePath, mEncoding)
        End If
    End Function
    ''' <summary>
    ''' The dialog opens on the current file name, or "NewFile" when there is none, and returns
    ''' False when the user cancels.
    ''' </summary>
    Public Overrides Function SaveAs(ByVal vEncoding As Encoding) As Boolean
        Dim vDialog As New System.Windows.Forms.SaveFileDialog
        'ファイル名、フィルタは、ディレクトリとは別のプロパティになっている。
        With vDialog
            If OpenFilePath = "" Then
                .FileName = "NewFile"
            Else
                .FileName = IO.Path.GetFileName(OpenFilePath)
            End If
            .Filter = "HTMLファイル(*.html)|*.html|HTMLファイル(*.htm)|*.htm|XMLファイル(*.xml)|*.xml|すべてのファイル(*.*)|*.*"
            'ファイルの拡張子を元に、ファイルのフィルタを自動的に指定する。
            If System.Text.RegularExpressions.Regex.Match(OpenFilePath, "html$", RegularExpressions.RegexOptions.IgnoreCase).Success Then
                .FilterIndex = 1
            ElseIf System.Text.RegularExpressions.Regex.Match(OpenFilePath, "htm$", RegularExpressions.RegexOptions.IgnoreCase).Success Then
                .FilterIndex = 2
            ElseIf System.Text.RegularExpressions.Regex.Match(OpenFilePath, "xml$", RegularExpressions.RegexOptions.IgnoreCase).Success Or
                System.Text.RegularExpressions.Regex.Match(mForm.ToolStripWriteSetting.Text, "xml", RegularExpressions.RegexOptions.IgnoreCase).Success Then

                .FilterIndex = 3

            Else
                .FilterIndex = 1
            End If
            'ダイアログボックスを閉じる前に現在のディレクトリを復元するようにする。
            .Title = "保存先のファイルを選択してください"
            .RestoreDirectory = True
            '既に存在するファイル名を指定したとき警告する。
            '既定値はTrue。
            .OverwritePrompt = True
            ' 指定したパスが存在しないとき、警告メッセージを表示する。
            .CheckPathExists = True
        End With
        'ダイアログを表示する。
        If vDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Return SaveSub(vDialog.FileName, vEncoding)
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Writes the tree to vFilePath. An existing file is first copied to a uniquely named
    ''' _Temp_ file in the same folder. That copy is deleted after a successful write. If the
    ''' write fails, the partly written file is replaced by the copy, so the previous content
    ''' comes back. Returns False when the file was not written (question declined or error).
    ''' </summary>
    Private Function SaveSub(ByVal vFilePath As String, vEncoding As Encoding) As Boolean
        'ファイルを保存する。

        Dim vBackupFileName As String = ""
        Try
            ' The first-save question is asked only when the home option is on and the file exists
            ' but is not yet in the history. A file is recorded in the history once, and only
            ' while the option is on, so later saves skip the question.
            If gConfig.Thread("Home").Thread("HomeType").Thread("chkFirstSaveCheck").DataValue("Checked") = "True" Then
                If File.Exists(vFilePath) AndAlso ExistsHistoryOfFilePath(vFilePath) = False Then
                    If CommonLibClass.QuestionBox("MarkupTreeで初めて上書きするファイルです。" & System.Environment.NewLine &
                                  "他のアプリケーションで作成したファイルをMarkupTreeで保存すると、ブラウザで表示したときに、レイアウトが崩れる恐れがあります。" & System.Environment.NewLine &
                                  "保存の前にバックアップを作成することをお勧めいたします。" & System.Environment.NewLine &
                                  System.Environment.NewLine &
                                  "保存してもよろしいですか？") = False Then
                        Return False
                    End If
                End If

                If ExistsHistoryOfFilePath(vFilePath) = False Then
                    InsertFileHistory(vFilePath)
                End If
            End If

            mMsg.MessageOut("保存中...", "SBar")
            Application.DoEvents()
            ' Focus moves to the tree before writing, and the form's FileSystemWatcher stops
            ' raising events so the write below raises no change notice.
            mForm.TreeView1.Focus()
            mForm.FileSystemWatcher1.EnableRaisingEvents = False
            If File.Exists(vFilePath) Then
                ' The backup copy is made in the same folder as the target, so the catch block can
                ' move it back over the target.
                vBackupFileName = IO.Path.GetDirectoryName(vFilePath) & "\" & FileSystemClass.CreateFileName("_Temp_" & IO.Path.GetFileName(vFilePath), IO.Path.GetDirectoryName(vFilePath))
                BackupFile(vFilePath)
                File.Copy(vFilePath, vBackupFileName)
            End If
            ' Opening the writer replaces the target. The writer gets the line-break style that
            ' LoadSource recorded, and mEncoding takes whatever encoding the writer reports.
            mFs = New FileStreamClass(vFilePath, False, vEncoding, mNewLine)
            mEncoding = mFs.Encoding

            ' The same refresh as in CopySource: tables rebuilt from the current setting and both
            ' stacks emptied, so nothing left over from an earlier write changes this one.
            SetEmptyElementList(mForm.ToolStripWriteSetting.Text, mEmptyElement)
            SetNoEditTagList(mForm.ToolStripWriteSetting.Text, mNoEditTag)
            SetNeedEndSlashList()
            mNotIndent = False
            mNoEditTagFlag.Clear()
            mNotBreakStack.Clear()
            ' Starting at level 1 on the root data gives the Top thread level 2 and the top-level
            ' elements level 3, which GetIndent turns into zero indent.
            SaveFile(mSetting, 1, enumSaveFileCheckMode.None)
            mFs.CloseWriterHandle()
            mOpenFilePath = vFilePath
            mForm.Text = IO.Path.GetFileName(mOpenFilePath) & " - MarkupTree"
            ' The tree's top node, found by its "Top" key, takes the new file name as its caption.
            mForm.TreeView1.Nodes("Top").Text = IO.Path.GetFileName(mOpenFilePath)
            mForm.SaveAndShowNodeAndPanel(mForm.TreeView1.SelectedNode)
            If vBackupFileName <> "" Then
                FileSystemClass.DeleteFile(vBackupFileName)
            End If
            mMsg.Clear("プログレスバー")
            mMsg.MessageOut("", "SBar")
            Return True
        Catch ex As Exception
            ' The writer is closed before the backup is restored, because the target file has to
            ' be deleted before the move.
            If Not mFs Is Nothing Then
                mFs.CloseWriterHandle()
            End If
            mMsg.Clear("プログレスバー")
            mMsg.MessageOut("", "SBar")
            mMsg.MessageOut("ファイルの保存中にエラーが発生しました。変更した内容は保存されませんでした。" & System.Environment.NewLine & ex.Message, "Err")
            If File.Exists(vBackupFileName) Then
                If File.Exists(vFilePath) Then
                    FileSystemClass.DeleteFile(vFilePath)
                End If

                FileSystemClass.MoveFile(vBackupFileName, vFilePath)
            End If
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Writes one node thread and, recursively, its children, returning text in string mode and ""
    ''' when writing to mFs. Order: the node's own start tag or content, then each child thread
    ''' whose key names a node kind, then the end tag. With TargetChecked or TargetNotChecked, a
    ''' node that fails the check writes nothing of its own, but its children are still visited and
    ''' can be written without it.
    ''' </summary>
    Private Function SaveFile(ByRef vData As DataClass, ByRef vLevel As Integer, ByRef vCheckMode As AppBaseApplicationClass.enumSaveFileCheckMode, Optional ByRef vSaveString As Boolean = False) As String
        Dim vDataOfStartTag As New DataClass
        Dim vSB As StringBuilder = Nothing
        Dim vTagEnd As String
        Dim WriteString As String
        Dim vCheckedNode As Boolean = True
        Dim vNotBreakStart As Boolean = False
        Dim vStartTag As String
        Dim vEndTagString As String
        Dim vEndTag As String
        Dim vVirtualTag As String = ""
        ' With a marker such as "VT", a virtual tag is written as "<!--VT div class="a" -->" and
        ' closed with "<!--VT /div -->", because the same start and end strings frame both tags.
        If GetWriteSetting() IsNot Nothing Then
            vVirtualTag = GetWriteSetting().Thread("txtVirtualTag").DataValue("Text")
        End If
        If vSaveString Then
            vSB = New StringBuilder
        End If
        With vData
            ' Only threads marked ThreadType "Node" are filtered by check state. The root and
            ' other threads always count as checked.
            If vCheckMode = enumSaveFileCheckMode.TargetChecked AndAlso .Exists("ThreadType") AndAlso .DataValue("ThreadType") = "Node" Then
                With mTreeCtrl
                    vCheckedNode = .GetNodeFromPath(.GetTreeNodeFullPathFromThread(vData)).Checked
                End With
            End If
            If vCheckMode = enumSaveFileCheckMode.TargetNotChecked AndAlso .Exists("ThreadType") AndAlso .DataValue("ThreadType") = "Node" Then
                With mTreeCtrl
                    vCheckedNode = Not (.GetNodeFromPath(.GetTreeNodeFullPathFromThread(vData)).Checked)
                End With
            End If

            If vCheckedNode Then
                If .Exists("TagType") Or .Exists("VirtualTagType") Then
                    If .Exists("TagType") Then
                        vStartTag = "TagType"
                        vEndTagString = "<"
                        vEndTag = ">"
                    Else
                        vStartTag = "VirtualTagType"
                        vEndTagString = "<!--" & vVirtualTag & " "
                        vEndTag = " -->"
                    End If
                    With .Thread(vStartTag)
                        ' The tag name goes through TagCaseConvert; attribute values are never
                        ' case-converted.
                        vDataOfStartTag.AddData(TagCaseConvert(.Thread("txtTag").DataValue("Text")))
                        If .Exists("grdMarkupProperty") Then
                            With .Thread("grdMarkupProperty").Thread("List")
                                For Each vKey As String In .Key
                                    With .Thread(vKey)
                                        ' A row is skipped when both name and value are empty. A
                                        ' value without a name is written as a quoted value alone.
                                        ' A name with an empty value becomes name="" when the
                                        ' empty-value cell is "True", and a bare name otherwise.
                                        ' For example, checked with flag False gives checked, and
                                        ' with flag True gives checked="".
                                        If .DataValue("0").Length > 0 Or .DataValue("1").Length > 0 Then
                                            Dim vPropertyValue As String
                                            ' Values pass through the write-replace rules for
                                            ' target type "属性値" before being quoted.
                                            vPropertyValue = HtmlSpecialChars(.DataValue("1"), vData, "属性値")
                                            If .DataValue("0").Length = 0 Then
                                                'プロパティ名がない場合
                                                vDataOfStartTag.AddData("""" & vPropertyValue & """")

                                            ElseIf .DataValue("1").Length = 0 Then
                                                '値がない場合

                                                If .DataValue("2") = "True" Then
                                                    vDataOfStartTag.AddData(TagCaseConvert(.DataValue("0")) & "=""""")
                                                Else
                                                    vDataOfStartTag.AddData(TagCaseConvert(.DataValue("0")))
                                                End If
                                            Else
                                                vDataOfStartTag.AddData(TagCaseConvert(.DataValue("0")) & "=""" & vPropertyValue & """")

                                            End If
                                        End If
                                    End With
                                Next
                            End With
                        End If

                        ' In slash mode the node's check box adds " /" to the start tag. Otherwise
                        ' mNeedEndSlash does.
                        If GetEmptyElementSlashMode() Then

                            If .Thread("chkEmptyElement").DataValue("Checked") = "True" Then
                                vTagEnd = " /" & vEndTag
                            Else
                                vTagEnd = vEndTag

                            End If
                        Else


                            If mNeedEndSlash.ContainsKey(.Thread("txtTag").DataValue("Text").ToUpper) Then
                                '           終端タグに"/"が必要なら追加する。
                                vTagEnd = " /" & vEndTag
                            Else
                                '               必要ないなら無視する。
                                vTagEnd = vEndTag
                            End If
                        End If

                        ' Inside a no-edit element, start tags get no indent so the region's text
                        ' is not shifted.
                        If mNoEditTagFlag.Count > 0 Then
                            '           編集禁止タグに入っている場合
                            WriteString = vEndTagString & vDataOfStartTag.GetAllDataValue(" ") & vTagEnd

                        Else
                            WriteString = GetIndent(vLevel - 3) & vEndTagString & vDataOfStartTag.GetAllDataValue(" ") & vTagEnd
                        End If
                        ' CheckNotBreak receives the unindented start tag, so its regular
                        ' expressions never see leading whitespace.
                        If CheckNotBreak(.Thread("txtTag").DataValue("Text"), vEndTagString & vDataOfStartTag.GetAllDataValue(" ") & vTagEnd, vData, vCheckMode) Then
                            ' The push happens before WriteData, so the element's own start tag is
                            ' already written without a line break.
                            mNotBreakStack.Push("x")
                            vNotBreakStart = True
                        End If
                        ' Pushed before the start tag is written but after its indent was chosen,
                        ' so a no-edit tag is indented itself while its contents, and its own
                        ' start-tag line ending, are not.
                        If mNoEditTag.ContainsKey(.ThreadOfPath("txtTag").DataValue("Text").ToUpper) Then
                            mNoEditTagFlag.Push("x")
                        End If

                        WriteData(vSaveString, vSB, WriteString)

                    End With
                End If
                ' Outside no-edit regions one trailing CRLF is dropped, then the text is split on
                ' CRLF and each line is written with the node's indent. "a\r\nb\r\n" becomes the
                ' two lines "a" and "b". Inside a no-edit region the text is written as it is.
                If .Exists("TextType") Then
                    Dim vSpl As New SplitClass
                    WriteString = .Thread("TextType").Thread("txtText").DataValue("Text")
                    ' Text passes through the write-replace rules for target type "テキスト", which
                    ' can test the node's ancestors.
                    WriteString = HtmlSpecialChars(WriteString, vData, "テキスト")
                    If mNoEditTagFlag.Count > 0 Then
                        WriteData(vSaveString, vSB, WriteString)
                    Else

                        If Right(WriteString, 2) = vbCrLf Then

                            WriteString = Left(WriteString, WriteString.Length - 2)
                        End If

                        vSpl.SplitD(WriteString, vbCrLf)
                        For Each vKey As String In vSpl.Data.Key
                            WriteData(vSaveString, vSB, GetIndent(vLevel - 3) & vSpl.Data.DataValue(vKey))
                        Next
                    End If

                End If
                If .Exists("CommentType") Then
                    With .Thread("CommentType")
                        WriteData(vSaveString, vSB, GetIndent(vLevel - 3) & "<!--" & .Thread("txtComment").DataValue("Text") & "-->")
                    End With
                End If
                If .Exists("ExclamationType") Then
                    With .Thread("ExclamationType")
                        WriteData(vSaveString, vSB, GetIndent(vLevel - 3) & "<!" & .Thread("txtExclamation").DataValue("Text") & ">")
                    End With
                End If
                If .Exists("QuestionType") Then
                    With .Thread("QuestionType")
                        WriteData(vSaveString, vSB, GetIndent(vLevel - 3) & "<?" & .Thread("txtQuestion").DataValue("Text") & "?>")
                    End With
                End If
                If .Exists("ConditionalSectionType") Then
                    With .Thread("ConditionalSectionType")
                        WriteData(vSaveString, vSB, GetIndent(vLevel - 3) & "<![" & .Thread("txtConditionalSection").DataValue("Text") & "]>")
                    End With
                End If
                ' The label picks the delimiters: "PHP" gives <?…?>, "ASP" gives <%…%>, and any
                ' other label leaves plain <…>. This write uses AppendLine and WriteLineNow
                ' directly, so it always ends with a line break, even inside a no-break or no-edit
                ' region.
                If .Exists("InnerScriptType") Then
                    With .Thread("InnerScriptType")
                        Dim vScriptEndTag As String = ""
                        If .Thread("lblInnerScript").DataValue("Text") = "PHP" Then
                            vScriptEndTag = "?"
                        ElseIf .Thread("lblInnerScript").DataValue("Text") = "ASP" Then
                            vScriptEndTag = "%"
                        End If

                        If vSaveString Then
                            vSB.AppendLine(GetIndent(vLevel - 3) & "<" & vScriptEndTag & .Thread("txtInnerScript").DataValue("Text") & vScriptEndTag & ">")
                        Else
                            mFs.WriteLineNow(GetIndent(vLevel - 3) & "<" & vScriptEndTag & .Thread("txtInnerScript").DataValue("Text") & vScriptEndTag & ">")
                        End If

                    End With

                End If

                ' Script text is written unindented through RawText. mNotIndent then stays True
                ' until a SCRIPT or STYLE end tag clears it, so nothing written in between is
                ' indented.
                If .Exists("ScriptType") Then
                    With .Thread("ScriptType")
                        If vSaveString Then
                            vSB.Append(RawText(.Thread("txtScript").DataValue("Text")))
                        Else
                            mFs.WriteNow(RawText(.Thread("txtScript").DataValue("Text")))
                        End If
                    End With

                    mNotIndent = True
                End If
                If .Exists("StyleType") Then
                    With .Thread("StyleType")
                        If vSaveString Then
                            vSB.Append(RawText(.Thread("txtStyle").DataValue("Text")))
                        Else
                            mFs.WriteNow(RawText(.Thread("txtStyle").DataValue("Text")))
                        End If
                    End With

                    mNotIndent = True
                End If
            End If
            For Each vKey As String In .Key
                ' Only threads whose keys look like node kinds are descended into; panel data such
                ' as TagType is skipped because of the key names and the Thread type check.
                If System.Text.RegularExpressions.Regex.Match(vKey, "HtmlTag.*|VirtualTag.*|HtmlText.*|Comment.*|InnerScript.*|Script.*|Style.*|Exclamation.*|Question.*|ConditionalSection.*|Top").Success And .DataType(vKey) = DataClass.eDataType.Thread Then
                    If vSaveString Then
                        Dim vNewLevel As Integer
                        ' In string mode a node holding TopType passes its own level to its
                        ' children, so copying the top node indents like a file save. Writing to
                        ' mFs always adds one level.
                        If vData.Exists("TopType") Then
                            vNewLevel = vLevel
                        Else
                            vNewLevel = vLevel + 1
                        End If
                        vSB.Append(SaveFile(.Thread(vKey), vNewLevel, vCheckMode, vSaveString))
                    Else
                        SaveFile(.Thread(vKey), vLevel + 1, vCheckMode)
                    End If

                End If
            Next

            ' The end tag is built only for a node that passed the check filter, the same
            ' condition under which its start tag was written.
            If vCheckedNode AndAlso (.Exists("TagType") Or .Exists("VirtualTagType")) Then

                If .Exists("TagType") Then
                    vStartTag = "TagType"
                    vEndTagString = "<"
                    vEndTag = ">"
                Else
                    vStartTag = "VirtualTagType"
                    vEndTagString = "<!--" & vVirtualTag & " "
                    vEndTag = " -->"

                End If
                With .Thread(vStartTag)
                    Dim vEndTagUpper As String = .Thread("txtTag").DataValue("Text").ToUpper
                    ' The no-edit flag is popped only by a tag that is itself in the no-edit list.
                    ' The closing tag is then built without indent, but written with a line break
                    ' once the stack is empty.
                    If mNoEditTagFlag.Count > 0 Then
                        If mNoEditTag.ContainsKey(vEndTagUpper) Then
                            mNoEditTagFlag.Pop()
                        End If

                        WriteString = vEndTagString & "/" & Me.TagCaseConvert(.Thread("txtTag").DataValue("Text")) & vEndTag
                    Else
                        WriteString = GetIndent(vLevel - 3) & vEndTagString & "/" & Me.TagCaseConvert(.Thread("txtTag").DataValue("Text")) & vEndTag
                    End If
                    ' Popping before WriteData means the end tag of a no-break element ends its
                    ' line, unless an outer region is still open.
                    If vNotBreakStart Then
                        mNotBreakStack.Pop()
                        vNotBreakStart = False
                    End If

                    ' Empty elements get no end tag. In slash mode that is decided by a check box
                    ' value of exactly "False"; otherwise by the name table.
                    If GetEmptyElementSlashMode() Then
                        If .Thread("chkEmptyElement").DataValue("Checked") = "False" Then
                            WriteData(vSaveString, vSB, WriteString)
                        End If
                    Else
                        If isEmptyElement(.Thread("txtTag").DataValue("Text"), mEmptyElement) = False Then
                            WriteData(vSaveString, vSB, WriteString)
                        End If
                    End If

                    ' Closing a SCRIPT or STYLE element turns indenting back on after the raw text
                    ' written for ScriptType or StyleType.
                    If vEndTagUpper = "SCRIPT" Or vEndTagUpper = "STYLE" Then
                        mNotIndent = False
                    End If
                End With
            End If

        End With

        If vSaveString Then
            Return vSB.ToString()
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Writes one piece of output, without a line break while any no-break or no-edit region is
    ''' open and as a full line otherwise. It writes into vSB in string mode and through mFs
    ''' otherwise.
    ''' </summary>
    Private Sub WriteData(ByRef vSaveString As Boolean, ByRef vSB As StringBuilder, ByRef WriteString As String)

        If (mNotBreakStack.Count > 0 Or mNoEditTagFlag.Count > 0) Then
            If vSaveString Then
                vSB.Append(WriteString)
            Else
                mFs.WriteNow(WriteString)
            End If
        Else
            If vSaveString Then
                vSB.AppendLine(WriteString)
            Else
                mFs.WriteLineNow(WriteString)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Script or style text as written after its start tag. The text keeps the line break read
    ''' after the start tag, and WriteData has already ended that line unless a no-break or no-edit
    ''' region is open, so one leading CRLF is then dropped.
    ''' </summary>
    Private Function RawText(ByVal vText As String) As String
        If mNotBreakStack.Count = 0 And mNoEditTagFlag.Count = 0 And Left(vText, 2) = vbCrLf Then
            Return Mid(vText, 3)
        End If
        Return vText
    End Function
    ''' <summary>
    ''' Returns True when a rule in the setting's livNotBreakList matches this tag. A rule whose
    ''' TagRegexp sub-item is "有効" is a case-insensitive regular expression tested against the whole
    ''' start tag; any other rule is compared with the tag name, ignoring case. A TagLimit above 0
    ''' limits the match to elements whose full text, measured by LenB, is no longer than the limit:
    ''' with limit 80, an element of 50 gives True, while one of 120 lets the next rule be tried.
    ''' </summary>
    Private Function CheckNotBreak(vTag As String, vTagFullString As String, vCurrentData As DataClass, ByVal vCheckMode As enumSaveFileCheckMode) As Boolean
        Dim vSelectedSettingName As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        If vSelectedSettingName.Length > 0 Then

            With gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSelectedSettingName).Thread("WriteSetting").Thread("WriteSettingType").Thread("livNotBreakList").Thread("ListViewItem")
                For Each vKey As String In .Key
                    With .Thread(vKey)

                        If .Thread("SubItem").DataValue("TagRegexp") = "有効" Then
                            If Regex.Match(vTagFullString, .DataValue("Text"), System.Text.RegularExpressions.RegexOptions.IgnoreCase).Success Then
                                With .Thread("SubItem")
                                    If CInt(.DataValue("TagLimit")) > 0 Then
                                        If CInt(.DataValue("TagLimit")) < CommonLibClass.LenB(GetTagString(vCurrentData, vCheckMode)) Then
                                        Else
                                            Return True
                                        End If
                                    Else
                                        Return True
                                    End If
                                End With
                            End If
                        Else

                            If vTag.ToUpper = .DataValue("Text").ToUpper Then
                                With .Thread("SubItem")
                                    If CInt(.DataValue("TagLimit")) > 0 Then
                                        If CInt(.DataValue("TagLimit")) < CommonLibClass.LenB(GetTagString(vCurrentData, vCheckMode)) Then
                                        Else
                                            Return True
                                        End If
                                    Else
                                        Return True
                                    End If
                                End With
                            End If
                        End If
                    End With

                Next
            End With
            ' No rule matched. With no setting selected, the function ends without a Return and
            ' yields False.
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds the complete text of the element, with start tag, contents and end tag on one line
    ''' and no indent, for CheckNotBreak to measure. Unlike SaveFile it applies no case conversion,
    ''' writes virtual tags with plain angle brackets, always takes " /&gt;" from mNeedEndSlash, and
    ''' drops end tags by the name table alone.
    ''' </summary>
    Private Function GetTagString(ByVal vData As DataClass, ByVal vCheckMode As enumSaveFileCheckMode) As String
        Dim vDataOfStartTag As New DataClass
        Dim vSB As StringBuilder = Nothing
        Dim vCheckedNode As Boolean = True
        Dim WriteString As String
        vSB = New StringBuilder
        With vData
            If vCheckMode = enumSaveFileCheckMode.TargetChecked AndAlso .Exists("ThreadType") AndAlso .DataValue("ThreadType") = "Node" Then
                With mTreeCtrl
                    vCheckedNode = .GetNodeFromPath(.GetTreeNodeFullPathFromThread(vData)).Checked
                End With
            End If
            If vCheckMode = enumSaveFileCheckMode.TargetNotChecked AndAlso .Exists("ThreadType") AndAlso .DataValue("ThreadType") = "Node" Then
                With mTreeCtrl
                    vCheckedNode = Not (.GetNodeFromPath(.GetTreeNodeFullPathFromThread(vData)).Checked)
                End With
            End If

            If vCheckedNode Then
                If .Exists("TagType") Or .Exists("VirtualTagType") Then
                    Dim vStartTag As String
                    If .Exists("TagType") Then
                        vStartTag = "TagType"
                    Else
                        vStartTag = "VirtualTagType"

                    End If
                    With .Thread(vStartTag)
                        vDataOfStartTag.AddData(.Thread("txtTag").DataValue("Text"))
                        If .Exists("grdMarkupProperty") Then
                            With .Thread("grdMarkupProperty").Thread("List")
                                For Each vKey As String In .Key
                                    With .Thread(vKey)
                                        If .DataValue("0").Length > 0 Or .DataValue("1").Length > 0 Then
                                            Dim vPropertyValue As String
                                            vPropertyValue = HtmlSpecialChars(.DataValue("1"), vData, "属性値")
                                            If .DataValue("0").Length = 0 Then
                                                vDataOfStartTag.AddData("""" & vPropertyValue & """")
                                            ElseIf .DataValue("1").Length = 0 Then
                                                If .DataValue("2") = "True" Then
                                                    vDataOfStartTag.AddData(.DataValue("0") & "=""""")
                                                Else
                                                    vDataOfStartTag.AddData(.DataValue("0"))
                                                End If
                                            Else
                                                vDataOfStartTag.AddData(.DataValue("0") & "=""" & vPropertyValue & """")
                                            End If

                                        End If
                                    End With
                                Next
                            End With

                        End If
                        If mNeedEndSlash.ContainsKey(.Thread("txtTag").DataValue("Text").ToUpper) Then
                            '           終端タグに"/"が必要なら追加する。
                            WriteString = " />"
                        Else
                            '               必要ないなら無視する。
                            WriteString = ">"
                        End If
                        Dim vStartTagString As String = "<" & vDataOfStartTag.GetAllDataValue(" ") & WriteString

                        vSB.Append(vStartTagString)

                    End With
                End If
                If .Exists("TextType") Then
                    Dim vSpl As New SplitClass
                    With .Thread("TextType")
                        Dim vString As String
                        ' Only one trailing CRLF is removed, matching what SaveFile writes for the
                        ' same text.
                        If Right(.Thread("txtText").DataValue("Text"), 2) = vbCrLf Then
                            vString = Left(.Thread("txtText").DataValue("Text"), .Thread("txtText").DataValue("Text").Length - 2)
                        Else
                            vString = .Thread("txtText").DataValue("Text")
                        End If
                        vSB.Append(vString)

                    End With
                End If
                If .Exists("CommentType") Then
                    With .Thread("CommentType")
                        vSB.Append("<!--" & .Thread("txtComment").DataValue("Text") & "-->")
                    End With
                End If
                If .Exists("ExclamationType") Then
                    With .Thread("ExclamationType")
                        vSB.Append("<!" & .Thread("txtExclamation").DataValue("Text") & ">")
                    End With
                End If
                If .Exists("QuestionType") Then
                    With .Thread("QuestionType")
                        vSB.Append("<?" & .Thread("txtQuestion").DataValue("Text") & "?>")
                    End With
                End If
                If .Exists("ConditionalSectionType") Then
                    With .Thread("ConditionalSectionType")
                        vSB.Append("<![" & .Thread("txtConditionalSection").DataValue("Text") & "]>")
                    End With
                End If
                If .Exists("InnerScriptType") Then
                    With .Thread("InnerScriptType")
                        Dim vScriptEndTag As String = ""
                        If .Thread("lblInnerScript").DataValue("Text") = "PHP" Then
                            vScriptEndTag = "?"
                        ElseIf .Thread("lblInnerScript").DataValue("Text") = "ASP" Then
                            vScriptEndTag = "%"
                        End If
                        vSB.Append("<" & vScriptEndTag & .Thread("txtInnerScript").DataValue("Text") & vScriptEndTag & ">")

                    End With

                End If
                If .Exists("ScriptType") Then
                    With .Thread("ScriptType")
                        vSB.Append(.Thread("txtScript").DataValue("Text"))
                    End With
                End If
                If .Exists("StyleType") Then
                    With .Thread("StyleType")
                        vSB.Append(.Thread("txtStyle").DataValue("Text"))
                    End With
                End If

            End If
            For Each vKey As String In .Key
                If System.Text.RegularExpressions.Regex.Match(vKey, "HtmlTag.*|VirtualTag.*|HtmlText.*|Comment.*|InnerScript.*|Script.*|Style.*|Exclamation.*|Question.*|ConditionalSection.*|Top").Success And .DataType(vKey) = DataClass.eDataType.Thread Then
                    ' Children are measured with the same check mode, so unchecked children left
                    ' out of the output are left out of the length too.
                    vSB.Append(GetTagString(.Thread(vKey), vCheckMode))
                End If
            Next
            If vCheckedNode AndAlso (.Exists("TagType") Or .Exists("VirtualTagType")) Then
                Dim vEndTag As String
                If .Exists("TagType") Then
                    vEndTag = "TagType"
                Else
                    vEndTag = "VirtualTagType"
                End If
                With .Thread(vEndTag)
                    Dim vWriteString As String = "</" & .Thread("txtTag").DataValue("Text") & ">"

                    If isEmptyElement(.Thread("txtTag").DataValue("Text"), mEmptyElement) = False Then
                        vSB.Append(vWriteString)
                    End If
                End With
            End If
        End With
        Return vSB.ToString()
    End Function
    ''' <summary>
    ''' Returns the indent for a level: nothing while mNotIndent is set or a no-break region is
    ''' open. Otherwise txtIndentLength tabs or spaces per level, so length 4 with spaces at level 2
    ''' gives 8 spaces. With no setting selected, 2 spaces per level.
    ''' </summary>
    Private Function GetIndent(ByVal vLevel As Integer) As String
        If mNotIndent Then
            Return ""
        ElseIf mNotBreakStack.Count > 0 Then
            Return ""
        Else
            Dim vSelectedSettingName As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
            If vSelectedSettingName.Length > 0 Then

                With gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSelectedSettingName).Thread("WriteSetting").Thread("WriteSettingType")
                    If .Thread("rdoIndentTab").DataValue("Checked") = "True" Then
                        Return StrDup(CInt(.Thread("txtIndentLength").DataValue("Text")) * vLevel, vbTab)
                    Else
                        Return Space(CInt(.Thread("txtIndentLength").DataValue("Text")) * vLevel)
                    End If
                End With
            Else
                Return Space(2 * vLevel)
            End If

        End If
    End Function
    ''' <summary>
    ''' Offers incremental word completion for the tag-name box. The popup is hidden while the IME
    ''' is composing, when the text has a selection, or when no setting is selected. The word list
    ''' comes from the setting's txtTagOfWord search, and searching happens only when chkTagOfWord
    ''' holds "False".
    ''' </summary>
    Private Sub txtTag_KeyUp(sender As Object, e As KeyEventArgs)
        Try
            If ImeInput Then
                HideIncrementalSearchForm()
                Exit Sub
            End If

            Dim vFocusBack As Boolean = True
            ' When the shared key handling reports that it handled the key, no search is started.
            If mFormIncrementalSearch.CommonTextBoxKeyUp(e, vFocusBack) = False Then
                Exit Sub

            End If
            If mForm.txtTag.SelectionLength > 0 Then
                HideIncrementalSearchForm()
                Exit Sub
            End If
            Dim vSelectedSettingName As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
            If vSelectedSettingName.Length > 0 Then
                With gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSelectedSettingName).Thread("Word").Thread("WordType")
                    If .Thread("chkTagOfWord").DataValue("Checked") = "False" Then
                        ' A fresh list is created before searching, because
                        ' SearchResultOfTagIncremental appends each returned row to mWordData.
                        mWordData = New DataClass
                        gAppLibrary.FullTextSearch = False
                        gAppLibrary.Search(.Thread("txtTagOfWord").DataValue("Text"), AddressOf SearchResultOfTagIncremental, True, True)
                        Me.FormIncrementalSearch.DispWord(mWordData, sender)
                        CType(PropertyClass, AppBasePropertyClass).ShowIncrementalSearch(sender, vFocusBack)


                    Else
                        '               検索ワードでは無かった場合

                    End If
                End With
            Else
                HideIncrementalSearchForm()
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Called once for each row the search returns; adds the row's TextData column as the "Text" of
    ''' a new thread in mWordData.
    ''' </summary>
    Sub SearchResultOfTagIncremental(vReader As SQLiteDataReader)
        With vReader
            mWordData.CreateThread("").AddData(.GetString(.GetOrdinal("TextData")), "Text")
        End With
    End Sub
    ''' <summary>
    ''' Registers the three handlers for a box; IdentTextRemoveHandler must remove the same three so
    ''' no handler is left on a disposed form.
    ''' </summary>
    Public Overrides Sub IdentTextAddHandler(vTextBox As TextBox)
        AddHandler vTextBox.KeyUp, AddressOf txtTag_KeyUp
        AddHandler vTextBox.PreviewKeyDown, AddressOf mIdentText_PreviewKeyDown
        AddHandler vTextBox.KeyPress, AddressOf mIdentText_KeyPress

    End Sub
    Public Overrides Sub IdentTextRemoveHandler(vTextBox As TextBox)
        RemoveHandler vTextBox.KeyUp, AddressOf txtTag_KeyUp
        RemoveHandler vTextBox.PreviewKeyDown, AddressOf mIdentText_PreviewKeyDown
        RemoveHandler vTextBox.KeyPress, AddressOf mIdentText_KeyPress

    End Sub

    ''' <summary>
    ''' Applies the setting's write-replace rules, in list order, to text of the given target type;
    ''' each rule works on the output of the one before. With a rule for &amp; to &amp;amp; followed
    ''' by one for &lt; to &amp;lt;, "a&lt;b&amp;c" becomes "a&amp;lt;b&amp;amp;c". In the other
    ''' order, the &amp; rule would turn the new "&amp;lt;" into "&amp;amp;lt;".
    ''' </summary>
    Public Function HtmlSpecialChars(ByVal vString As String, ByVal vThread As DataClass, ByVal vTargetType As String) As String
        Dim vTarget As String = vString
        Dim vSelectedSettingName As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        If vSelectedSettingName.Length > 0 Then

            With gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSelectedSettingName).Thread("WriteSetting").Thread("WriteSettingType").Thread("livWriteReplace").Thread("ListViewItem")
                For Each vKey As String In .Key
                    With .Thread(vKey).Thread("SubItem")
                        If .DataValue("WriteReplaceTargetType") = vTargetType Then
                            Dim vCheck As Boolean
                            ' Attribute-value rules always apply. Other rules apply when their
                            ' condition is empty, or when CheckReplaceCondition finds a matching
                            ' ancestor, which "ない場合" reverses.
                            If .DataValue("WriteReplaceTargetType") = "属性値" OrElse .DataValue("WriteReplaceCondition") = "" Then
                                vCheck = True
                            Else
                                vCheck = CheckReplaceCondition(vThread, .DataValue("WriteReplaceCondition"), CInt(.DataValue("WriteReplaceLevel")))
                                If .DataValue("WriteReplaceMatch") = "ない場合" Then
                                    vCheck = Not vCheck
                                End If

                            End If

                            If vCheck Then
                                ' The pattern is read from the rule's SubItem thread under the
                                ' rule's own key, and the replacement string can use .NET
                                ' substitutions such as $1.
                                vTarget = Regex.Replace(vTarget, .DataValue(vKey), .DataValue("WriteReplaceString"))

                            End If
                        End If
                    End With
                Next
            End With
        End If
        Return vTarget
    End Function
    ''' <summary>
    ''' The read-side counterpart of HtmlSpecialChars, using the livReadReplace rules and the same
    ''' condition logic.
    ''' </summary>
    Public Function HtmlSpecialCharsDecode(ByVal vString As String, ByVal vThread As DataClass, ByVal vTargetType As String) As String
        Dim vTarget As String = vString
        Dim vSelectedSettingName As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        If vSelectedSettingName.Length > 0 Then

            With gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSelectedSettingName).Thread("WriteSetting").Thread("WriteSettingType").Thread("livReadReplace").Thread("ListViewItem")
                For Each vKey As String In .Key
                    With .Thread(vKey).Thread("SubItem")
                        If .DataValue("ReadReplaceTargetType") = vTargetType Then
                            Dim vCheck As Boolean
                            If .DataValue("ReadReplaceTargetType") = "属性値" OrElse .DataValue("ReadReplaceCondition") = "" Then
                                vCheck = True
                            Else
                                vCheck = CheckReplaceCondition(vThread, .DataValue("ReadReplaceCondition"), CInt(.DataValue("ReadReplaceLevel")))
                                If .DataValue("ReadReplaceMatch") = "ない場合" Then
                                    vCheck = Not vCheck
                                End If

                            End If

                            If vCheck Then
                                Dim vReadReplaceString As String = .DataValue("ReadReplaceString")

                                ' The escapes \r, \n and \t in the replacement become real control
                                ' characters unless a backslash comes right before them. So "x\n"
                                ' ends in a line feed, while "x\\n" keeps its "\n".
                                vReadReplaceString = Regex.Replace(vReadReplaceString, "(?<!\\)\\r", vbCr)
                                vReadReplaceString = Regex.Replace(vReadReplaceString, "(?<!\\)\\n", vbLf)
                                vReadReplaceString = Regex.Replace(vReadReplaceString, "(?<!\\)\\t", vbTab)
                                vReadReplaceString = Regex.Replace(vReadReplaceString, "\\", "\")

                                vTarget = Regex.Replace(vTarget, .DataValue(vKey), vReadReplaceString)

                            End If
                        End If
                    End With
                Next
            End With
        End If
        Return vTarget
    End Function
    ''' <summary>
    ''' Walks up the ancestors of vData looking for a tag whose name matches the vTag pattern,
    ''' ignoring case, within vLevel tag levels. Virtual-tag ancestors are passed without using up a
    ''' level. Any other ancestor, such as the top node, ends the walk with False. With level 2,
    ''' text inside &lt;b&gt; inside &lt;p&gt; and the pattern "p": b fails, the walk goes on with
    ''' level 1 and p matches. With level 1 the walk stops after b.
    ''' </summary>
    Private Function CheckReplaceCondition(ByVal vData As DataClass, ByVal vTag As String, ByVal vLevel As Integer) As Boolean

        If vLevel <= 0 Then
            '                        指定されている深さ以上の場合検索を打ち切る。
            Return False
        End If
        If vData.Parent Is Nothing Then
            '           指定されている深さまでに、ルート階層に達した場合は、False
            Return False

        End If


        With vData.Parent
            If .Exists("TagType") = False AndAlso .Exists("VirtualTagType") = False Then
                Return False
            ElseIf .Exists("TagType") Then
                If Regex.Match(.Thread("TagType").Thread("txtTag").DataValue("Text"), vTag, RegexOptions.IgnoreCase).Success Then

                    Return True
                Else
                    Return CheckReplaceCondition(vData.Parent, vTag, vLevel - 1)
                End If
            ElseIf .Exists("VirtualTagType") Then
                '           VirtualTagの場合そのままスルー。(N階層上のタグの条件指定とするため)
                With .Thread("VirtualTagType").Thread("txtTag")
                    Return CheckReplaceCondition(vData.Parent, vTag, vLevel)
                End With
            End If
        End With


    End Function
    ''' <summary>
    ''' Converts a tag or attribute name to lower or upper case as the setting's radio buttons say.
    ''' With neither set, or no setting selected, the name is kept as it is.
    ''' </summary>
    Public Function TagCaseConvert(ByVal vString As String) As String
        Dim vTarget As String = vString
        Dim vSelectedSettingName As String = ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        If vSelectedSettingName.Length > 0 Then
            With gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(vSelectedSettingName).Thread("WriteSetting").Thread("WriteSettingType")
                If .Thread("rdoTagLowerCase").DataValue("Checked") = "True" Then
                    vTarget = vTarget.ToLower

                ElseIf .Thread("rdoTagUpperCase").DataValue("Checked") = "True" Then
                    vTarget = vTarget.ToUpper
                End If
            End With
        End If
        Return vTarget
    End Function
    ''' <summary>
    ''' Returns the slash mode and, only when it is off, refreshes mEmptyElement from the selected
    ''' setting. In slash mode the table keeps whatever it held before.
    ''' </summary>
    Public Function SetEmptyElementStting() As Boolean
        Dim vEmptyElementSlash As Boolean = GetEmptyElementSlashMode()
        If vEmptyElementSlash = False Then
            SetEmptyElementList(mForm.ToolStripWriteSetting.Text, mEmptyElement)
        End If
        Return vEmptyElementSlash
    End Function

    ''' <summary>
    ''' Takes the tree display length from the tree setting when it has a txtTreeDispLength entry;
    ''' otherwise mTreeDispLength is left as it was.
    ''' </summary>
    Public Overrides Sub SetTreeDispLength()
        If GetTreeSetting.Exists("txtTreeDispLength") Then

            mTreeDispLength = CInt(GetTreeSetting.Thread("txtTreeDispLength").DataValue("Text"))
        End If
    End Sub
    ''' <summary>
    ''' The tag box's handlers are removed first, so key events can no longer reach this object once
    ''' it is disposed.
    ''' </summary>
    Public Overrides Sub Dispose()
        IdentTextRemoveHandler(mForm.txtTag)

        Dispose(True)

        ' Visual Basicは、アクティブなIDisposable参照がある場合、ターミネータで GC.SuppressFinalize のコールをサイレントで追加し、パフォーマンスの改善を図ります。
        GC.SuppressFinalize(Me)
    End Sub
End Class
