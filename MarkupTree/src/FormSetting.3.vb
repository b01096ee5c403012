' Sets up the application's settings window: a tree on the left picks which settings panel is
' shown on the right. On load it clones the global configuration into mSetting and builds a
' TreeAndPanelContorlClass that links node types, panels, images and named control groups. It then
' restores the tree from mSetting, or builds a default tree when none is stored, and reselects the
' saved node. The controller raises eInitializePanel so a panel can fill in its default values,
' and eCustomLoad so list-view colours can be repainted after stored data is applied. One string
' key per panel (for example "SettingTypeType") ties the panel, the control group, the node
' registration and the init dispatch together.
Imports MarkupTreeLib.Base
Imports MarkupTreeLib.Base.CSharp
Imports MarkupTreeLib.BelvoRo.VB

Partial Public Class FormSetting
    Inherits Form

#Region "フォームイベントプロシージャー"
    ''' <summary>
    ''' The order of steps matters here. Layout, font and messages come first. LoadSetting must run
    ''' before mSetting is handed to the tree loader, and panels, groups, nodes and images are
    ''' registered before the tree is loaded. Any exception goes to ErrorMessage, and nothing after
    ''' the failing step runs.
    ''' </summary>
    Private Sub FromSetting_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            With SplitContainer1
                .Panel1MinSize = (150)
                ' The right panel's minimum width reaches the right edge of lblCommonSet, so that
                ' label is never clipped. For example, Left 12 plus PreferredWidth 130 gives 142.
                .Panel2MinSize = (lblCommonSet.Left + lblCommonSet.PreferredWidth)
                ' 156 is at least the left panel's minimum of 150, so the initial splitter
                ' position is valid.
                .SplitterDistance = (156)
            End With
            Me.Width = (650)
            Me.Height = (460)
            Dim vFont As New AppFontSettingClass()
            vFont.SetFont(Me)
            ' The message control is bound to this form. Under the key pair "Err"/"MsgBox1" it
            ' registers a critical-style message box captioned "MarkupTree".
            mMsg = New MessageControlClass()
            With mMsg
                .Form = Me
                .RegisterObject("Err", "MsgBox1", New MsgboxMessage("MarkupTree", MsgBoxStyle.Critical))
            End With
            ' This must come before the tree load further down, which reads its nodes from
            ' mSetting.
            LoadSetting()
            'コントロール保存エリア設定
            mTreeCtrl = New TreeAndPanelContorlClass(Me, TreeView1)
            ' This is called before any .Ctrl group is used in the With block below.
            mTreeCtrl.CreateControlSaveLoad(Me)
            With mTreeCtrl
                ' Each panel key is reused as the group name, as the RegisterNode panel argument
                ' and as a Select Case label in mTreeCtrl_eInitializePanel. A new panel needs the
                ' same key in all four places.
                .RegisterPanel("HomeType", PanelHome)
                .RegisterPanel("SettingTypeListType", PanelSettingTypeList)
                .RegisterPanel("SettingTypeType", PanelSettingType)
                .RegisterPanel("CssSettingTypeType", PanelCssSettingType)
                .RegisterPanel("WriteSettingType", PanelWriteSetting)
                .RegisterPanel("TreeSettingType", PanelTreeSetting)
                .RegisterPanel("WordType", PanelWord)
                .RegisterPanel("MarkupType", PanelMarkup)
                .RegisterPanel("CssType", PanelCss)
                .RegisterPanel("CssWriteSettingType", PanelCssWriteSetting)
                .RegisterPanel("CssTreeSettingType", PanelCssTreeSetting)
                .RegisterPanel("CssWordType", PanelCssWord)
                ' This runs only after all twelve panels have been registered.
                .FillAllPanel()
                ' Controls are named by string. Renaming a control in the designer without
                ' updating its name here drops it from its group.
                With .Ctrl.Group("HomeType")
                    .AddControlName("chkHighLevelSetting")
                    .AddControlName("chkBackup")
                    .AddControlName("txtBackupFolder")
                    .AddControlName("chkBackupHistory")
                    .AddControlName("chkFirstSaveCheck")
                    .AddControlName("livFont")
                    .AddControlName("cboFontSize")
                    .AddControlName("tabCommonSetting")
                End With
                With .Ctrl.Group("SettingTypeListType")
                    .AddControlName("chkSettingTypeSearchRegexp")
                    .AddControlName("chkSettingTypeSearchIgnoreCase")
                    .AddControlName("cboSettingTypeSearchSettingType")
                    .AddControlName("cboSettingTypeSearchTarget")
                    .AddControlName("txtSettingTypeSearchString")
                    .AddControlName("livSettingTypeAutoSelectList")
                    .AddControlName("cboSettingTypeStartup")
                End With
                With .Ctrl
                    ' Both combo boxes get their items from SetTypeSettingList during panel
                    ' initialisation. SaveListItems is turned off for each of them.
                    .AddComboBoxOption("cboSettingTypeStartup").SaveListItems = (False)
                    .AddComboBoxOption("cboSettingTypeSearchSettingType").SaveListItems = (False)
                End With
                With .Ctrl.Group("WriteSettingType")
                    .AddControlName("txtNotBreakTag")
                    .AddControlName("chkNotBreakTagRegexp")
                    .AddControlName("txtNotBreakTagLimit")
                    .AddControlName("livNotBreakList")
                    .AddControlName("livEmptyElementList")
                    .AddControlName("txtEmptyElementTag")
                    .AddControlName("chkEmptyElementClose")
                    .AddControlName("txtIndentLength")
                    .AddControlName("rdoIndentTab")
                    .AddControlName("rdoIndentSpace")
                    .AddControlName("txtNoEditTagList")
                    .AddControlName("rdoEmptyElementList")
                    .AddControlName("rdoEmptyElementSlash")
                    .AddControlName("chkVirtualTag")
                    .AddControlName("txtVirtualTag")
                    .AddControlName("rdoTagLowerCase")
                    .AddControlName("rdoTagUpperCase")
                    .AddControlName("rdoTagIgnoreCase")
                    .AddControlName("livReadReplace")
                    .AddControlName("txtReadReplaceTarget")
                    .AddControlName("txtReadReplaceString")
                    .AddControlName("txtReadReplaceCondition")
                    .AddControlName("txtReadReplaceLevel")
                    .AddControlName("rdoReadReplaceMatch")
                    .AddControlName("rdoReadReplaceNotMatch")
                    .AddControlName("rdoReadReplaceTargetText")
                    .AddControlName("rdoReadReplaceTargetAttribute")
                    .AddControlName("grpReadRepCondition")
                    .AddControlName("livWriteReplace")
                    .AddControlName("txtWriteReplaceTarget")
                    .AddControlName("txtWriteReplaceString")
                    .AddControlName("txtWriteReplaceCondition")
                    .AddControlName("txtWriteReplaceLevel")
                    .AddControlName("rdoWriteReplaceMatch")
                    .AddControlName("rdoWriteReplaceNotMatch")
                    .AddControlName("rdoWriteReplaceTargetText")
                    .AddControlName("rdoWriteReplaceTargetAttribute")
                    .AddControlName("grpWriteRepCondition")
                    .AddControlName("tabWriteSetting")
                End With
                With .Ctrl.Group("TreeSettingType")
                    .AddControlName("txtTreeAttributeCondition")
                    .AddControlName("livTreeAttributeList")
                    .AddControlName("txtTreeAttributeName")
                    .AddControlName("chkTreeInsertFocus")
                    .AddControlName("txtTreeDispLength")
                End With
                With .Ctrl.Group("SettingTypeType")
                    .AddControlName("chkMarkupStyle")
                    .AddControlName("chkMarkupScript")
                    .AddControlName("chkMarkupAsp")
                    .AddControlName("chkMarkupPhp")
                    .AddControlName("chkMarkupConditionalSelction")
                    .AddControlName("chkMarkupQuestion")
                    .AddControlName("chkMarkupExclamation")
                    .AddControlName("livColorList")
                    .AddControlName("tabSettingType")
                End With
                With .Ctrl.Group("CssSettingTypeType")
                    .AddControlName("livCssColorList")
                End With
                With .Ctrl.Group("WordType")
                    .AddControlName("txtTagOfWord")
                    .AddControlName("txtPropertyOfWord")
                    .AddControlName("chkTagOfWord")
                    .AddControlName("chkPropertyOfWord")
                End With
                ' This group registers no controls, and InitializeControlOnMarkupType is empty
                ' too.
                With .Ctrl.Group("MarkupType")
                End With
                With .Ctrl.Group("CssType")
                    .AddControlName("txtCssExclusionEndString")
                    .AddControlName("txtCssExclusionStartString")
                End With
                With .Ctrl.Group("CssWriteSettingType")
                    .AddControlName("txtCssIndentLength")
                    .AddControlName("rdoCssIndentTab")
                    .AddControlName("rdoCssIndentSpace")
                    .AddControlName("chkCssDontOutEmptyProperty")
                End With
                With .Ctrl.Group("CssTreeSettingType")
                    .AddControlName("chkCssTreeInsertFocus")
                    .AddControlName("txtCssTreeDispLength")
                End With
                With .Ctrl.Group("CssWordType")
                    .AddControlName("txtCssPropertyOfWord")
                    .AddControlName("chkCssPropertyOfWord")
                End With
                'ノード☆パネル 関連付け
                .RegisterNode("Home", "HomeType", "Home16", "")
                ' The arguments are node type, panel key, image key and a second image key. Only
                ' the two SettingType kinds supply a non-empty second key, paired with folder
                ' icons. Every image key used must exist in ImageList1 below.
                .RegisterNode("SettingTypeList", "SettingTypeListType", "Html16", "")
                .RegisterNode("SettingType", "SettingTypeType", "ClosedFolder16", "OpenFolder16")
                .RegisterNode("WriteSetting", "WriteSettingType", "Tag16", "")
                .RegisterNode("TreeSetting", "TreeSettingType", "TreeText16", "")
                .RegisterNode("Word", "WordType", "Word16", "")
                .RegisterNode("Markup", "MarkupType", "MarkupForm16", "")
                .RegisterNode("Css", "CssType", "CssForm16", "")
                .RegisterNode("CssSettingType", "CssSettingTypeType", "ClosedFolder16", "OpenFolder16")
                .RegisterNode("CssWriteSetting", "CssWriteSettingType", "CssSelector16", "")
                .RegisterNode("CssTreeSetting", "CssTreeSettingType", "TreeCssText16", "")
                .RegisterNode("CssWord", "CssWordType", "Word16", "")


                .BaseKeyName = "設定"
                'イメージリスト
                With ImageList1.Images
                    ' The keys added here are the ones RegisterNode refers to above.
                    .Add("Home16", My.Resources.Home16)
                    .Add("Tag16", My.Resources.Tag16)
                    .Add("Html16", My.Resources.Html16)
                    ' RegisterNode uses the key "ClosedFolder16". The resource property that
                    ' supplies the image is spelled differently.
                    .Add("ClosedFolder16", My.Resources.ClosedFolde16)
                    .Add("OpenFolder16", My.Resources.OpenFolder16)
                    .Add("Note16", My.Resources.Note16)
                    .Add("TreeText16", My.Resources.TreeText16)
                    .Add("Word16", My.Resources.Word16)
                    .Add("MarkupForm16", My.Resources.MarkupForm16)
                    .Add("CssForm16", My.Resources.CssForm16)
                    .Add("CssSelector16", My.Resources.CssSelector16)
                    .Add("TreeCssText16", My.Resources.TreeCssText16)
                End With
            End With
            'ノードの読込み
            Dim vTreeObj As New TreeViewSaveLoadClass(TreeView1)
            ' The tree is read from the cloned mSetting, not from gConfig itself.
            vTreeObj.TreeData = (mSetting)
            vTreeObj.Load(Nothing, TreeViewSaveLoadClass.eCreateMode.Normal)
            ' This branch runs only when the stored data produced no nodes.
            If TreeView1.Nodes.Count = 0 Then
                With mTreeCtrl
                    ' GetNodes takes a backslash path of node keys, so each parent must be added
                    ' before its children. Both branches use the key "SettingTypeList"; they
                    ' differ only by the path "Home\Markup" versus "Home\Css".
                    .AddNode(TreeView1.Nodes, "Home", "共通設定", "Home")
                    .AddNode(.GetNodes("Home"), "Markup", "マークアップ設定", "Markup")
                    .AddNode(.GetNodes("Home\Markup"), "SettingTypeList", "タイプ別設定", "SettingTypeList")
                    .AddNode(.GetNodes("Home\Markup\SettingTypeList"), "SettingType", "標準", "SettingType")
                    .AddNode(.GetNodes("Home\Markup\SettingTypeList\SettingType"), "TreeSetting", "ツリー設定", "TreeSetting")
                    .AddNode(.GetNodes("Home\Markup\SettingTypeList\SettingType"), "Word", "単語設定", "Word")
                    .AddNode(.GetNodes("Home\Markup\SettingTypeList\SettingType"), "WriteSetting", "入出力設定", "WriteSetting")
                    .AddNode(.GetNodes("Home"), "Css", "CSS設定", "Css")
                    .AddNode(.GetNodes("Home\Css"), "SettingTypeList", "タイプ別設定", "SettingTypeList")
                    .AddNode(.GetNodes("Home\Css\SettingTypeList"), "CssSettingType", "標準", "CssSettingType")
                    .AddNode(.GetNodes("Home\Css\SettingTypeList\CssSettingType"), "CssTreeSetting", "CSSツリー設定", "CssTreeSetting")
                    .AddNode(.GetNodes("Home\Css\SettingTypeList\CssSettingType"), "CssWord", "CSS単語設定", "CssWord")
                    .AddNode(.GetNodes("Home\Css\SettingTypeList\CssSettingType"), "CssWriteSetting", "CSS入出力設定", "CssWriteSetting")
                End With
            End If
            ' This runs whether the tree was loaded or freshly built.
            vTreeObj.LoadSelectedNode()
            LoadFormSetting(Me, Nothing, Nothing)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Any earlier copy is cleared before being replaced by a new clone of gConfig, so repeated
    ''' calls never keep stale entries.
    ''' </summary>
    Private Sub LoadSetting()
        If mSetting IsNot Nothing Then
            mSetting.Clear()
        End If
        mSetting = gConfig.Clone(False, Nothing)
    End Sub
#End Region

#Region "ツリーコントロールイベントプロシージャー"
    ''' <summary>
    ''' This picks the defaults routine for the panel key the controller reports. All twelve
    ''' registered keys have a case, and an unknown key does nothing. Errors are reported rather
    ''' than thrown back into the controller.
    ''' </summary>
    Private Sub mTreeCtrl_eInitializePanel(vName As String, vNode As TreeNode) Handles mTreeCtrl.eInitializePanel
        Try
            Select Case vName
                Case "HomeType" : InitializeControlOnHomeType(vNode)
                Case "MarkupType" : InitializeControlOnMarkupType(vNode)
                Case "SettingTypeListType" : InitializeControlOnSettingTypeListType(vNode)
                Case "SettingTypeType" : InitializeControlOnSettingTypeType(vNode)
                Case "WriteSettingType" : InitializeControlOnWriteSettingType(vNode)
                Case "TreeSettingType" : InitializeControlOnTreeSettingType(vNode)
                Case "CssType" : InitializeControlOnCssType(vNode)
                Case "CssSettingTypeType" : InitializeControlOnCssSettingTypeType(vNode)
                Case "WordType" : InitializeControlOnWordType(vNode)
                Case "CssWriteSettingType" : InitializeControlOnCssWriteSettingType(vNode)
                Case "CssWordType" : InitializeControlOnCssWordType(vNode)
                Case "CssTreeSettingType" : InitializeControlOnCssTreeSettingType(vNode)
            End Select
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Stored list-view data carries each colour only as hex text in the "TargetColor" subitem, so
    ''' the swatch colours are rebuilt here. Each stored item key must equal an item Name given by
    ''' AddColorItem, because items are looked up by key. Groups other than the two colour groups
    ''' are left untouched.
    ''' </summary>
    Private Sub mTreeCtrl_eCustomLoad(vCtrlSaveLoad As CtrlSaveLoadClass, vData As DataClass, vGroupName As String, vContainer As Control.ControlCollection) Handles mTreeCtrl.eCustomLoad
        If vGroupName = "SettingTypeType" Then
            Dim vList As DataClass = vData("SettingTypeType")("livColorList")("ListViewItem")
            For Each vItemName As String In vList.Key
                Dim vSub As DataClass = vList(vItemName)("SubItem")
                livColorList.Items(vItemName).UseItemStyleForSubItems = False
                ' The prefix "FF" makes the colour opaque. For example, "CCFFCC" becomes
                ' "FFCCFFCC", which Convert.ToInt32 in base 16 reads as -3342388, and FromArgb
                ' turns that into alpha 255 with RGB CC, FF, CC.
                livColorList.Items(vItemName).SubItems("TargetColor").BackColor = Drawing.Color.FromArgb(Convert.ToInt32("FF" & vSub.DataValue("TargetColor"), 16))
                ' With the text colour equal to the background, the hex text is hidden and the
                ' cell shows only the colour.
                livColorList.Items(vItemName).SubItems("TargetColor").ForeColor = livColorList.Items(vItemName).SubItems("TargetColor").BackColor
                vSub = Nothing
            Next
            vList = Nothing
        ElseIf vGroupName = "CssSettingTypeType" Then
            ' This is the same repaint as above, for the CSS colour list.
            Dim vList As DataClass = vData("CssSettingTypeType")("livCssColorList")("ListViewItem")
            For Each vItemName As String In vList.Key
                Dim vSub As DataClass = vList(vItemName)("SubItem")
                livCssColorList.Items(vItemName).UseItemStyleForSubItems = False
                livCssColorList.Items(vItemName).SubItems("TargetColor").BackColor = Drawing.Color.FromArgb(Convert.ToInt32("FF" & vSub.DataValue("TargetColor"), 16))
                livCssColorList.Items(vItemName).SubItems("TargetColor").ForeColor = livCssColorList.Items(vItemName).SubItems("TargetColor").BackColor
                vSub = Nothing
            Next
            vList = Nothing
        End If
    End Sub
#End Region

#Region "プライベートメソッド"

    ''' <summary>
    ''' These are the Home panel defaults.
    ''' </summary>
    Private Sub InitializeControlOnHomeType(ByRef vNode As TreeNode)
        chkHighLevelSetting.Checked = (False)
        chkBackup.Checked = (True)
        txtBackupFolder.Text = ("backup_markuptree")
        chkBackupHistory.Checked = (True)
        chkFirstSaveCheck.Checked = (True)
        'フォントリスト
        mFontInitialProc = (True)
        ' Clear removes columns as well as items, so the columns are added again on every
        ' initialisation.
        livFont.Clear()
        With livFont.Columns.Add("対象")
            .Name = ("HeaderFontTarget")
            .Width = (200)
            .TextAlign = HorizontalAlignment.Left
        End With
        With livFont.Columns.Add("フォント")
            .Name = ("HeaderTargetFontName")
            .Width = (150)
            .TextAlign = HorizontalAlignment.Left
        End With
        With livFont.Columns.Add("サイズ")
            .Name = ("HeaderTargetFontSize")
            .Width = (50)
            .TextAlign = HorizontalAlignment.Left
        End With
        ' All seven targets start with the recommended font at size "9", the same value the size
        ' combo is set to below.
        AddFontItem(livFont, "基本", gFontClass.GetRecommendFontName, "9")
        AddFontItem(livFont, "メイン画面の基本", gFontClass.GetRecommendFontName, "9")
        AddFontItem(livFont, "メイン画面のツリー", gFontClass.GetRecommendFontName, "9")
        AddFontItem(livFont, "メイン画面のグリッド", gFontClass.GetRecommendFontName, "9")
        AddFontItem(livFont, "メイン画面のテキストボックス", gFontClass.GetRecommendFontName, "9")
        AddFontItem(livFont, "コンテキストメニュー", gFontClass.GetRecommendFontName, "9")
        AddFontItem(livFont, "インクリメンタルサーチ画面", gFontClass.GetRecommendFontName, "9")
        ' No font target is selected yet after the rebuild.
        lblFontTarget.Text = ("未選択")
        lstFontName.Items.Clear()
        ' The font name list is made from the keys of gFontClass.Data, in the order they are
        ' enumerated.
        With gFontClass.Data
            For Each vFontName As String In .Key
                lstFontName.Items.Add(vFontName)
            Next
        End With
        'フォントサイズコンボボックス
        With cboFontSize.Items
            .Clear()
            .Add("6")
            .Add("7")
            .Add("8")
            .Add("8.5")
            .Add("9")
            .Add("9.5")
            .Add("10")
            .Add("10.5")
            .Add("11")
            .Add("12")
            .Add("14")
            .Add("16")
            .Add("18")
            .Add("20")
        End With
        cboFontSize.Text = ("9")
        mFontInitialProc = (False)
    End Sub
    ''' <summary>
    ''' The item's Name is set to its display text, so later lookups by key use that same text. The
    ''' subitems are named "TargetFontName" and "TargetFontSize" so they can be addressed by name
    ''' instead of by column index.
    ''' </summary>
    Private Sub AddFontItem(vListView As ListView, vName As String, vFontName As String, vFontSize As String)
        With vListView.Items.Add(vName)
            ' Setting UseItemStyleForSubItems to False lets each subitem carry its own colours and
            ' font instead of the row's.
            .UseItemStyleForSubItems = (False)
            .Name = (vName)
            .SubItems.Add(vFontName).Name = ("TargetFontName")
            .SubItems.Add(vFontSize).Name = ("TargetFontSize")
        End With
    End Sub

    ''' <summary>
    ''' The Markup panel has no defaults to set.
    ''' </summary>
    Private Sub InitializeControlOnMarkupType(ByRef vNode As TreeNode)
    End Sub
    ''' <summary>
    ''' The path is chosen from the parent node's display text. A parent shown as "マークアップ設定" gives
    ''' "\Home\Markup\SettingTypeList\", and any other parent, such as "CSS設定", gives the CSS path.
    ''' Renaming the Markup node text would therefore send it to the CSS branch.
    ''' </summary>
    Private Sub InitializeControlOnSettingTypeListType(ByRef vNode As TreeNode)
        'タイプ別設定起動初期設定
        Dim vTypeNodePath As String
        If vNode.Parent.Text = ("マークアップ設定") Then
            vTypeNodePath = ("\Home\Markup\SettingTypeList\")
        Else
            vTypeNodePath = ("\Home\Css\SettingTypeList\")
        End If
        ' The startup combo is filled from the type nodes under the chosen path.
        SetTypeSettingList(vTypeNodePath, cboSettingTypeStartup)
        'タイプ別設定自動読込設定
        livSettingTypeAutoSelectList.Clear()
        With livSettingTypeAutoSelectList.Columns.Add("識別名")
            .Name = ("HeaderSettingName")
            .Width = (68)
            .TextAlign = HorizontalAlignment.Left
        End With
        With livSettingTypeAutoSelectList.Columns.Add("選択設定")
            .Name = ("HeaderSearchSettingType")
            .Width = (68)
            .TextAlign = HorizontalAlignment.Left
        End With
        With livSettingTypeAutoSelectList.Columns.Add("対象")
            .Name = ("HeaderSearchTarget")
            .Width = (60)
            .TextAlign = HorizontalAlignment.Left
        End With
        With livSettingTypeAutoSelectList.Columns.Add("条件")
            .Name = ("HeaderSearchString")
            .Width = (86)
            .TextAlign = HorizontalAlignment.Left
        End With
        With livSettingTypeAutoSelectList.Columns.Add("正規表現")
            .Name = ("HeaderSearchRegexp")
            .Width = (64)
            .TextAlign = HorizontalAlignment.Left
        End With
        With livSettingTypeAutoSelectList.Columns.Add("大文字小文字")
            .Name = ("HeaderSearchIgnoreCase")
            .Width = (90)
            .TextAlign = HorizontalAlignment.Left
        End With
        ' Key and value are identical, so the display text and the selected value are the same
        ' string.
        Dim vList As New ArrayList
        With vList
            .Add(New KeyValuePair(Of String, String)("フルパスのファイル名", "フルパスのファイル名"))
            .Add(New KeyValuePair(Of String, String)("ソース", "ソース"))
        End With
        With cboSettingTypeSearchTarget
            .DataSource = (vList)
            .DisplayMember = ("Value")
            .ValueMember = ("Key")
            ' Assigning Text selects the entry whose display value matches.
            .Text = ("フルパスのファイル名")
        End With
        txtSettingTypeSearchString.Text = ("")
        ' The search combo is filled from the same path as the startup combo.
        SetTypeSettingList(vTypeNodePath, cboSettingTypeSearchSettingType)
        chkSettingTypeSearchRegexp.Checked = (False)
        chkSettingTypeSearchIgnoreCase.Checked = (False)
        ' The handler is called directly with Nothing arguments so that controls depending on the
        ' regexp checkbox match its unchecked state. The handler must therefore tolerate a Nothing
        ' sender.
        chkSettingTypeSearchRegexp_CheckedChanged(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' These are the defaults for a type node: every embedded-markup checkbox is unchecked, and the
    ''' colour table is rebuilt.
    ''' </summary>
    Private Sub InitializeControlOnSettingTypeType(ByRef vNode As TreeNode)
        chkMarkupStyle.Checked = (False)
        chkMarkupScript.Checked = (False)
        chkMarkupAsp.Checked = (False)
        chkMarkupPhp.Checked = (False)
        chkMarkupConditionalSelction.Checked = (False)
        chkMarkupQuestion.Checked = (False)
        chkMarkupExclamation.Checked = (False)
        'ツリーの色
        livColorList.Clear()
        With livColorList.Columns.Add("対象")
            .Name = ("HeaderColorTarget")
            .Width = (150)
            .TextAlign = HorizontalAlignment.Left
        End With
        With livColorList.Columns.Add("カラー")
            .Name = ("HeaderTargetColor")
            .Width = (80)
            .TextAlign = HorizontalAlignment.Left
        End With
        ' These 31 names become item keys. eCustomLoad later looks items up by these keys, so they
        ' must not change without matching stored data.
        AddColorItem(livColorList, "ツリーの背景", "FFFFFF")
        AddColorItem(livColorList, "ツリーのトップノード", "000000")
        AddColorItem(livColorList, "ツリーの要素ノード", "000000")
        AddColorItem(livColorList, "ツリーのコメントノード", "000000")
        AddColorItem(livColorList, "ツリーのテキストノード", "000000")
        AddColorItem(livColorList, "ツリーのスタイルノード", "000000")
        AddColorItem(livColorList, "ツリーのスクリプトノード", "000000")
        AddColorItem(livColorList, "ツリーのASP,PHPノード", "000000")
        AddColorItem(livColorList, "ツリーの!宣言ノード", "000000")
        AddColorItem(livColorList, "ツリーの?宣言ノード", "000000")
        AddColorItem(livColorList, "ツリーの条件セクションノード", "000000")
        AddColorItem(livColorList, "ツリーの仮想要素ノード", "000000")
        AddColorItem(livColorList, "グリッドの背景", "CCCCCC")
        AddColorItem(livColorList, "グリッドの偶数行", "FFFFFF")
        AddColorItem(livColorList, "グリッドの奇数行", "CCFFCC")
        AddColorItem(livColorList, "テキストの背景", "FFFFFF")
        AddColorItem(livColorList, "テキストの文字", "000000")
        AddColorItem(livColorList, "コメントの背景", "FFFFFF")
        AddColorItem(livColorList, "コメントの文字", "000000")
        AddColorItem(livColorList, "スタイルの背景", "FFFFFF")
        AddColorItem(livColorList, "スタイルの文字", "000000")
        AddColorItem(livColorList, "スクリプトの背景", "FFFFFF")
        AddColorItem(livColorList, "スクリプトの文字", "000000")
        AddColorItem(livColorList, "!宣言の背景", "FFFFFF")
        AddColorItem(livColorList, "!宣言の文字", "000000")
        AddColorItem(livColorList, "?宣言の背景", "FFFFFF")
        AddColorItem(livColorList, "?宣言の文字", "000000")
        AddColorItem(livColorList, "条件セクションの背景", "FFFFFF")
        AddColorItem(livColorList, "条件セクションの文字", "000000")
        AddColorItem(livColorList, "ASP,PHPの背景", "FFFFFF")
        AddColorItem(livColorList, "ASP,PHPの文字", "000000")
    End Sub
    ''' <summary>
    ''' vColorString is expected to be six hex digits, RRGGBB. For example, "CCCCCC" becomes
    ''' "FFCCCCCC", an opaque grey. A string that is not hex makes Convert.ToInt32 throw
    ''' FormatException.
    ''' </summary>
    Private Sub AddColorItem(vListView As ListView, vName As String, vColorString As String)
        With vListView.Items.Add(vName)
            .UseItemStyleForSubItems = (False)
            Dim vColor As Drawing.Color = Drawing.Color.FromArgb(Convert.ToInt32("FF" & vColorString, 16))
            .Name = (vName)
            ' The subitem text keeps the hex string, and both colours equal the parsed colour, so
            ' only the swatch is visible. It is named "TargetColor" for eCustomLoad to find.
            With .SubItems.Add(vColorString, vColor, vColor, vListView.Font)
                .Name = ("TargetColor")
            End With
        End With
    End Sub

#End Region

End Class
