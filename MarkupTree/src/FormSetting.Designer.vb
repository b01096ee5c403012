Partial Class FormSetting
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSetting))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelCssSettingType = New System.Windows.Forms.Panel()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.btnCssColorSelect = New System.Windows.Forms.Button()
        Me.lblCssTargetColor = New System.Windows.Forms.Label()
        Me.lblCssColorTarget = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.livCssColorList = New System.Windows.Forms.ListView()
        Me.ColumnHeader23 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader24 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblCssSettingType = New System.Windows.Forms.Label()
        Me.PanelCssWriteSetting = New System.Windows.Forms.Panel()
        Me.chkCssDontOutEmptyProperty = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.txtCssIndentLength = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.rdoCssIndentTab = New System.Windows.Forms.RadioButton()
        Me.rdoCssIndentSpace = New System.Windows.Forms.RadioButton()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.PanelMarkup = New System.Windows.Forms.Panel()
        Me.lblMarkup = New System.Windows.Forms.Label()
        Me.PanelWriteSetting = New System.Windows.Forms.Panel()
        Me.tabWriteSetting = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.rdoTagIgnoreCase = New System.Windows.Forms.RadioButton()
        Me.rdoTagUpperCase = New System.Windows.Forms.RadioButton()
        Me.rdoTagLowerCase = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtIndentLength = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rdoIndentTab = New System.Windows.Forms.RadioButton()
        Me.rdoIndentSpace = New System.Windows.Forms.RadioButton()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.txtVirtualTag = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.chkVirtualTag = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rdoEmptyElementSlash = New System.Windows.Forms.RadioButton()
        Me.rdoEmptyElementList = New System.Windows.Forms.RadioButton()
        Me.livEmptyElementList = New System.Windows.Forms.ListView()
        Me.HeaderTag = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.HeaderEmptyElement = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtEmptyElementTag = New System.Windows.Forms.TextBox()
        Me.chkEmptyElementClose = New System.Windows.Forms.CheckBox()
        Me.btnAddEmptyElement = New System.Windows.Forms.Button()
        Me.btnDelEmptyElement = New System.Windows.Forms.Button()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtNotBreakTagLimit = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.chkNotBreakTagRegexp = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtNotBreakTag = New System.Windows.Forms.TextBox()
        Me.btnAddNotBreak = New System.Windows.Forms.Button()
        Me.btnDelNotBreak = New System.Windows.Forms.Button()
        Me.livNotBreakList = New System.Windows.Forms.ListView()
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.txtNoEditTagList = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.grpReadReplace = New System.Windows.Forms.GroupBox()
        Me.rdoReadReplaceTargetAttribute = New System.Windows.Forms.RadioButton()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.rdoReadReplaceTargetText = New System.Windows.Forms.RadioButton()
        Me.grpReadRepCondition = New System.Windows.Forms.GroupBox()
        Me.rdoReadReplaceNotMatch = New System.Windows.Forms.RadioButton()
        Me.rdoReadReplaceMatch = New System.Windows.Forms.RadioButton()
        Me.txtReadReplaceLevel = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.txtReadReplaceCondition = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.btnReadReplaceDown = New System.Windows.Forms.Button()
        Me.btnReadReplaceUp = New System.Windows.Forms.Button()
        Me.txtReadReplaceString = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtReadReplaceTarget = New System.Windows.Forms.TextBox()
        Me.btnReadReplaceAdd = New System.Windows.Forms.Button()
        Me.btnReadReplaceDelete = New System.Windows.Forms.Button()
        Me.livReadReplace = New System.Windows.Forms.ListView()
        Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader14 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader25 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader19 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader20 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.grpWriteReplace = New System.Windows.Forms.GroupBox()
        Me.rdoWriteReplaceTargetAttribute = New System.Windows.Forms.RadioButton()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.rdoWriteReplaceTargetText = New System.Windows.Forms.RadioButton()
        Me.grpWriteRepCondition = New System.Windows.Forms.GroupBox()
        Me.rdoWriteReplaceNotMatch = New System.Windows.Forms.RadioButton()
        Me.rdoWriteReplaceMatch = New System.Windows.Forms.RadioButton()
        Me.txtWriteReplaceLevel = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txtWriteReplaceCondition = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.btnWriteReplaceDown = New System.Windows.Forms.Button()
        Me.btnWriteReplaceUp = New System.Windows.Forms.Button()
        Me.txtWriteReplaceString = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txtWriteReplaceTarget = New System.Windows.Forms.TextBox()
        Me.btnWriteReplaceAdd = New System.Windows.Forms.Button()
        Me.btnWriteReplaceDelete = New System.Windows.Forms.Button()
        Me.livWriteReplace = New System.Windows.Forms.ListView()
        Me.ColumnHeader15 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader16 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader26 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader17 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader18 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelTreeSetting = New System.Windows.Forms.Panel()
        Me.txtTreeDispLength = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.chkTreeInsertFocus = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtTreeAttributeCondition = New System.Windows.Forms.TextBox()
        Me.livTreeAttributeList = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtTreeAttributeName = New System.Windows.Forms.TextBox()
        Me.btnAddTreeAttribute = New System.Windows.Forms.Button()
        Me.btnDelTreeAttribute = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PanelSettingType = New System.Windows.Forms.Panel()
        Me.tabSettingType = New System.Windows.Forms.TabControl()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.chkMarkupStyle = New System.Windows.Forms.CheckBox()
        Me.chkMarkupExclamation = New System.Windows.Forms.CheckBox()
        Me.chkMarkupPhp = New System.Windows.Forms.CheckBox()
        Me.chkMarkupScript = New System.Windows.Forms.CheckBox()
        Me.chkMarkupQuestion = New System.Windows.Forms.CheckBox()
        Me.chkMarkupAsp = New System.Windows.Forms.CheckBox()
        Me.chkMarkupConditionalSelction = New System.Windows.Forms.CheckBox()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.btnColorSelect = New System.Windows.Forms.Button()
        Me.lblTargetColor = New System.Windows.Forms.Label()
        Me.lblColorTarget = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.livColorList = New System.Windows.Forms.ListView()
        Me.ColumnHeader21 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader22 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PanelWord = New System.Windows.Forms.Panel()
        Me.chkPropertyOfWord = New System.Windows.Forms.CheckBox()
        Me.chkTagOfWord = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtPropertyOfWord = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtTagOfWord = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.PanelCssWord = New System.Windows.Forms.Panel()
        Me.chkCssPropertyOfWord = New System.Windows.Forms.CheckBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtCssPropertyOfWord = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.PanelSettingTypeList = New System.Windows.Forms.Panel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cboSettingTypeSearchTarget = New System.Windows.Forms.ComboBox()
        Me.chkSettingTypeSearchIgnoreCase = New System.Windows.Forms.CheckBox()
        Me.btnSettingTypeAutoSelectDown = New System.Windows.Forms.Button()
        Me.btnSettingTypeAutoSelectUp = New System.Windows.Forms.Button()
        Me.chkSettingTypeSearchRegexp = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cboSettingTypeSearchSettingType = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtSettingTypeSearchString = New System.Windows.Forms.TextBox()
        Me.livSettingTypeAutoSelectList = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnSettingTypeAutoSelectAdd = New System.Windows.Forms.Button()
        Me.btnSettingTypeAutoSelectDelete = New System.Windows.Forms.Button()
        Me.cboSettingTypeStartup = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnAddSetting = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelCss = New System.Windows.Forms.Panel()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.txtCssExclusionEndString = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtCssExclusionStartString = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.PanelHome = New System.Windows.Forms.Panel()
        Me.tabCommonSetting = New System.Windows.Forms.TabControl()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.chkHighLevelSetting = New System.Windows.Forms.CheckBox()
        Me.chkFirstSaveCheck = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.chkBackupHistory = New System.Windows.Forms.CheckBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.txtBackupFolder = New System.Windows.Forms.TextBox()
        Me.chkBackup = New System.Windows.Forms.CheckBox()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.lblFontTarget = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.cboFontSize = New System.Windows.Forms.ComboBox()
        Me.lstFontName = New System.Windows.Forms.ListBox()
        Me.livFont = New System.Windows.Forms.ListView()
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader28 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblCommonSet = New System.Windows.Forms.Label()
        Me.PanelCssTreeSetting = New System.Windows.Forms.Panel()
        Me.txtCssTreeDispLength = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.chkCssTreeInsertFocus = New System.Windows.Forms.CheckBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.PanelCssSettingType.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.PanelCssWriteSetting.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.PanelMarkup.SuspendLayout()
        Me.PanelWriteSetting.SuspendLayout()
        Me.tabWriteSetting.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.grpReadReplace.SuspendLayout()
        Me.grpReadRepCondition.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.grpWriteReplace.SuspendLayout()
        Me.grpWriteRepCondition.SuspendLayout()
        Me.PanelTreeSetting.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.PanelSettingType.SuspendLayout()
        Me.tabSettingType.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.PanelWord.SuspendLayout()
        Me.PanelCssWord.SuspendLayout()
        Me.PanelSettingTypeList.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.PanelCss.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.PanelHome.SuspendLayout()
        Me.tabCommonSetting.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.PanelCssTreeSetting.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelCssSettingType)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelCssWriteSetting)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelMarkup)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelWriteSetting)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelTreeSetting)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelSettingType)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelWord)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelCssWord)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelSettingTypeList)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelCss)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelHome)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelCssTreeSetting)
        Me.SplitContainer1.Size = New System.Drawing.Size(1054, 827)
        Me.SplitContainer1.SplitterDistance = 150
        Me.SplitContainer1.TabIndex = 0
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.ItemHeight = 18
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(150, 827)
        Me.TreeView1.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'PanelCssSettingType
        '
        Me.PanelCssSettingType.Controls.Add(Me.GroupBox19)
        Me.PanelCssSettingType.Controls.Add(Me.lblCssSettingType)
        Me.PanelCssSettingType.Location = New System.Drawing.Point(12, 794)
        Me.PanelCssSettingType.Name = "PanelCssSettingType"
        Me.PanelCssSettingType.Size = New System.Drawing.Size(461, 364)
        Me.PanelCssSettingType.TabIndex = 11
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.btnCssColorSelect)
        Me.GroupBox19.Controls.Add(Me.lblCssTargetColor)
        Me.GroupBox19.Controls.Add(Me.lblCssColorTarget)
        Me.GroupBox19.Controls.Add(Me.Label44)
        Me.GroupBox19.Controls.Add(Me.Label45)
        Me.GroupBox19.Controls.Add(Me.livCssColorList)
        Me.GroupBox19.Location = New System.Drawing.Point(5, 40)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(444, 216)
        Me.GroupBox19.TabIndex = 13
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "カラー定義"
        '
        'btnCssColorSelect
        '
        Me.btnCssColorSelect.Location = New System.Drawing.Point(119, 178)
        Me.btnCssColorSelect.Name = "btnCssColorSelect"
        Me.btnCssColorSelect.Size = New System.Drawing.Size(60, 27)
        Me.btnCssColorSelect.TabIndex = 1
        Me.btnCssColorSelect.Text = "色選択"
        Me.btnCssColorSelect.UseVisualStyleBackColor = True
        '
        'lblCssTargetColor
        '
        Me.lblCssTargetColor.BackColor = System.Drawing.Color.White
        Me.lblCssTargetColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCssTargetColor.Location = New System.Drawing.Point(63, 179)
        Me.lblCssTargetColor.Name = "lblCssTargetColor"
        Me.lblCssTargetColor.Size = New System.Drawing.Size(50, 25)
        Me.lblCssTargetColor.TabIndex = 29
        '
        'lblCssColorTarget
        '
        Me.lblCssColorTarget.AutoSize = True
        Me.lblCssColorTarget.Location = New System.Drawing.Point(43, 152)
        Me.lblCssColorTarget.Name = "lblCssColorTarget"
        Me.lblCssColorTarget.Size = New System.Drawing.Size(41, 12)
        Me.lblCssColorTarget.TabIndex = 28
        Me.lblCssColorTarget.Text = "未選択"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(9, 185)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(32, 12)
        Me.Label44.TabIndex = 27
        Me.Label44.Text = "カラー"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(9, 152)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(31, 12)
        Me.Label45.TabIndex = 25
        Me.Label45.Text = "対象:"
        '
        'livCssColorList
        '
        Me.livCssColorList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader23, Me.ColumnHeader24})
        Me.livCssColorList.Location = New System.Drawing.Point(6, 18)
        Me.livCssColorList.Name = "livCssColorList"
        Me.livCssColorList.Size = New System.Drawing.Size(432, 124)
        Me.livCssColorList.TabIndex = 0
        Me.livCssColorList.UseCompatibleStateImageBehavior = False
        Me.livCssColorList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader23
        '
        Me.ColumnHeader23.Text = "対象"
        Me.ColumnHeader23.Width = 215
        '
        'ColumnHeader24
        '
        Me.ColumnHeader24.Text = "カラー"
        Me.ColumnHeader24.Width = 100
        '
        'lblCssSettingType
        '
        Me.lblCssSettingType.BackColor = System.Drawing.Color.Gray
        Me.lblCssSettingType.ForeColor = System.Drawing.Color.White
        Me.lblCssSettingType.Location = New System.Drawing.Point(3, 9)
        Me.lblCssSettingType.Name = "lblCssSettingType"
        Me.lblCssSettingType.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.lblCssSettingType.Size = New System.Drawing.Size(467, 18)
        Me.lblCssSettingType.TabIndex = 12
        Me.lblCssSettingType.Text = "タイプ別設定"
        Me.lblCssSettingType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelCssWriteSetting
        '
        Me.PanelCssWriteSetting.Controls.Add(Me.chkCssDontOutEmptyProperty)
        Me.PanelCssWriteSetting.Controls.Add(Me.GroupBox8)
        Me.PanelCssWriteSetting.Controls.Add(Me.Label22)
        Me.PanelCssWriteSetting.Location = New System.Drawing.Point(39, 758)
        Me.PanelCssWriteSetting.Name = "PanelCssWriteSetting"
        Me.PanelCssWriteSetting.Size = New System.Drawing.Size(479, 367)
        Me.PanelCssWriteSetting.TabIndex = 9
        '
        'chkCssDontOutEmptyProperty
        '
        Me.chkCssDontOutEmptyProperty.AutoSize = True
        Me.chkCssDontOutEmptyProperty.Location = New System.Drawing.Point(11, 101)
        Me.chkCssDontOutEmptyProperty.Name = "chkCssDontOutEmptyProperty"
        Me.chkCssDontOutEmptyProperty.Size = New System.Drawing.Size(231, 16)
        Me.chkCssDontOutEmptyProperty.TabIndex = 15
        Me.chkCssDontOutEmptyProperty.Text = "プロパティが空の場合はセレクタを出力しない"
        Me.chkCssDontOutEmptyProperty.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.txtCssIndentLength)
        Me.GroupBox8.Controls.Add(Me.Label20)
        Me.GroupBox8.Controls.Add(Me.Label21)
        Me.GroupBox8.Controls.Add(Me.rdoCssIndentTab)
        Me.GroupBox8.Controls.Add(Me.rdoCssIndentSpace)
        Me.GroupBox8.Location = New System.Drawing.Point(5, 39)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(310, 53)
        Me.GroupBox8.TabIndex = 14
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "インデント"
        '
        'txtCssIndentLength
        '
        Me.txtCssIndentLength.Location = New System.Drawing.Point(272, 20)
        Me.txtCssIndentLength.MaxLength = 2
        Me.txtCssIndentLength.Name = "txtCssIndentLength"
        Me.txtCssIndentLength.Size = New System.Drawing.Size(26, 19)
        Me.txtCssIndentLength.TabIndex = 2
        Me.txtCssIndentLength.Text = "2"
        Me.txtCssIndentLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(6, 23)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(29, 12)
        Me.Label20.TabIndex = 3
        Me.Label20.Text = "種類"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(219, 23)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(29, 12)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "個数"
        '
        'rdoCssIndentTab
        '
        Me.rdoCssIndentTab.AutoSize = True
        Me.rdoCssIndentTab.Location = New System.Drawing.Point(151, 21)
        Me.rdoCssIndentTab.Name = "rdoCssIndentTab"
        Me.rdoCssIndentTab.Size = New System.Drawing.Size(40, 16)
        Me.rdoCssIndentTab.TabIndex = 1
        Me.rdoCssIndentTab.Text = "タブ"
        Me.rdoCssIndentTab.UseVisualStyleBackColor = True
        '
        'rdoCssIndentSpace
        '
        Me.rdoCssIndentSpace.AutoSize = True
        Me.rdoCssIndentSpace.Checked = True
        Me.rdoCssIndentSpace.Location = New System.Drawing.Point(66, 21)
        Me.rdoCssIndentSpace.Name = "rdoCssIndentSpace"
        Me.rdoCssIndentSpace.Size = New System.Drawing.Size(61, 16)
        Me.rdoCssIndentSpace.TabIndex = 0
        Me.rdoCssIndentSpace.TabStop = True
        Me.rdoCssIndentSpace.Text = "スペース"
        Me.rdoCssIndentSpace.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.Color.Gray
        Me.Label22.ForeColor = System.Drawing.Color.White
        Me.Label22.Location = New System.Drawing.Point(3, 9)
        Me.Label22.Name = "Label22"
        Me.Label22.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label22.Size = New System.Drawing.Size(467, 18)
        Me.Label22.TabIndex = 13
        Me.Label22.Text = "CSS入出力設定"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelMarkup
        '
        Me.PanelMarkup.Controls.Add(Me.lblMarkup)
        Me.PanelMarkup.Location = New System.Drawing.Point(538, 21)
        Me.PanelMarkup.Name = "PanelMarkup"
        Me.PanelMarkup.Size = New System.Drawing.Size(105, 65)
        Me.PanelMarkup.TabIndex = 7
        '
        'lblMarkup
        '
        Me.lblMarkup.BackColor = System.Drawing.Color.Gray
        Me.lblMarkup.ForeColor = System.Drawing.Color.White
        Me.lblMarkup.Location = New System.Drawing.Point(3, 9)
        Me.lblMarkup.Name = "lblMarkup"
        Me.lblMarkup.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.lblMarkup.Size = New System.Drawing.Size(467, 18)
        Me.lblMarkup.TabIndex = 12
        Me.lblMarkup.Text = "マークアップ設定"
        Me.lblMarkup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelWriteSetting
        '
        Me.PanelWriteSetting.Controls.Add(Me.tabWriteSetting)
        Me.PanelWriteSetting.Controls.Add(Me.Label2)
        Me.PanelWriteSetting.Location = New System.Drawing.Point(64, 716)
        Me.PanelWriteSetting.Name = "PanelWriteSetting"
        Me.PanelWriteSetting.Size = New System.Drawing.Size(475, 423)
        Me.PanelWriteSetting.TabIndex = 2
        '
        'tabWriteSetting
        '
        Me.tabWriteSetting.Controls.Add(Me.TabPage1)
        Me.tabWriteSetting.Controls.Add(Me.TabPage2)
        Me.tabWriteSetting.Controls.Add(Me.TabPage9)
        Me.tabWriteSetting.Controls.Add(Me.TabPage3)
        Me.tabWriteSetting.Controls.Add(Me.TabPage4)
        Me.tabWriteSetting.Location = New System.Drawing.Point(3, 30)
        Me.tabWriteSetting.Name = "tabWriteSetting"
        Me.tabWriteSetting.SelectedIndex = 0
        Me.tabWriteSetting.Size = New System.Drawing.Size(467, 373)
        Me.tabWriteSetting.TabIndex = 27
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox15)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox12)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(459, 347)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "設定1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.rdoTagIgnoreCase)
        Me.GroupBox15.Controls.Add(Me.rdoTagUpperCase)
        Me.GroupBox15.Controls.Add(Me.rdoTagLowerCase)
        Me.GroupBox15.Location = New System.Drawing.Point(6, 123)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(447, 53)
        Me.GroupBox15.TabIndex = 3
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "出力時の要素名と属性名の変換"
        '
        'rdoTagIgnoreCase
        '
        Me.rdoTagIgnoreCase.AutoSize = True
        Me.rdoTagIgnoreCase.Location = New System.Drawing.Point(232, 23)
        Me.rdoTagIgnoreCase.Name = "rdoTagIgnoreCase"
        Me.rdoTagIgnoreCase.Size = New System.Drawing.Size(76, 16)
        Me.rdoTagIgnoreCase.TabIndex = 3
        Me.rdoTagIgnoreCase.Text = "変換しない"
        Me.rdoTagIgnoreCase.UseVisualStyleBackColor = True
        '
        'rdoTagUpperCase
        '
        Me.rdoTagUpperCase.AutoSize = True
        Me.rdoTagUpperCase.Location = New System.Drawing.Point(121, 23)
        Me.rdoTagUpperCase.Name = "rdoTagUpperCase"
        Me.rdoTagUpperCase.Size = New System.Drawing.Size(87, 16)
        Me.rdoTagUpperCase.TabIndex = 2
        Me.rdoTagUpperCase.Text = "大文字にする"
        Me.rdoTagUpperCase.UseVisualStyleBackColor = True
        '
        'rdoTagLowerCase
        '
        Me.rdoTagLowerCase.AutoSize = True
        Me.rdoTagLowerCase.Checked = True
        Me.rdoTagLowerCase.Location = New System.Drawing.Point(9, 23)
        Me.rdoTagLowerCase.Name = "rdoTagLowerCase"
        Me.rdoTagLowerCase.Size = New System.Drawing.Size(87, 16)
        Me.rdoTagLowerCase.TabIndex = 1
        Me.rdoTagLowerCase.TabStop = True
        Me.rdoTagLowerCase.Text = "小文字にする"
        Me.rdoTagLowerCase.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtIndentLength)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.rdoIndentTab)
        Me.GroupBox1.Controls.Add(Me.rdoIndentSpace)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(310, 53)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "インデント"
        '
        'txtIndentLength
        '
        Me.txtIndentLength.Location = New System.Drawing.Point(272, 20)
        Me.txtIndentLength.MaxLength = 2
        Me.txtIndentLength.Name = "txtIndentLength"
        Me.txtIndentLength.Size = New System.Drawing.Size(26, 19)
        Me.txtIndentLength.TabIndex = 2
        Me.txtIndentLength.Text = "2"
        Me.txtIndentLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "種類"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(219, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "個数"
        '
        'rdoIndentTab
        '
        Me.rdoIndentTab.AutoSize = True
        Me.rdoIndentTab.Location = New System.Drawing.Point(151, 21)
        Me.rdoIndentTab.Name = "rdoIndentTab"
        Me.rdoIndentTab.Size = New System.Drawing.Size(40, 16)
        Me.rdoIndentTab.TabIndex = 1
        Me.rdoIndentTab.Text = "タブ"
        Me.rdoIndentTab.UseVisualStyleBackColor = True
        '
        'rdoIndentSpace
        '
        Me.rdoIndentSpace.AutoSize = True
        Me.rdoIndentSpace.Checked = True
        Me.rdoIndentSpace.Location = New System.Drawing.Point(66, 21)
        Me.rdoIndentSpace.Name = "rdoIndentSpace"
        Me.rdoIndentSpace.Size = New System.Drawing.Size(61, 16)
        Me.rdoIndentSpace.TabIndex = 0
        Me.rdoIndentSpace.TabStop = True
        Me.rdoIndentSpace.Text = "スペース"
        Me.rdoIndentSpace.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.txtVirtualTag)
        Me.GroupBox12.Controls.Add(Me.Label31)
        Me.GroupBox12.Controls.Add(Me.chkVirtualTag)
        Me.GroupBox12.Location = New System.Drawing.Point(6, 65)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(238, 52)
        Me.GroupBox12.TabIndex = 2
        Me.GroupBox12.TabStop = False
        '
        'txtVirtualTag
        '
        Me.txtVirtualTag.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtVirtualTag.Location = New System.Drawing.Point(123, 21)
        Me.txtVirtualTag.MaxLength = 50
        Me.txtVirtualTag.Name = "txtVirtualTag"
        Me.txtVirtualTag.Size = New System.Drawing.Size(101, 19)
        Me.txtVirtualTag.TabIndex = 4
        Me.txtVirtualTag.Text = "#tag"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(7, 24)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(53, 12)
        Me.Label31.TabIndex = 3
        Me.Label31.Text = "識別文字"
        '
        'chkVirtualTag
        '
        Me.chkVirtualTag.AutoSize = True
        Me.chkVirtualTag.BackColor = System.Drawing.Color.White
        Me.chkVirtualTag.Location = New System.Drawing.Point(6, 0)
        Me.chkVirtualTag.Name = "chkVirtualTag"
        Me.chkVirtualTag.Size = New System.Drawing.Size(133, 16)
        Me.chkVirtualTag.TabIndex = 0
        Me.chkVirtualTag.Text = "仮想要素を有効にする"
        Me.chkVirtualTag.UseVisualStyleBackColor = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(459, 347)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "設定2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdoEmptyElementSlash)
        Me.GroupBox2.Controls.Add(Me.rdoEmptyElementList)
        Me.GroupBox2.Controls.Add(Me.livEmptyElementList)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtEmptyElementTag)
        Me.GroupBox2.Controls.Add(Me.chkEmptyElementClose)
        Me.GroupBox2.Controls.Add(Me.btnAddEmptyElement)
        Me.GroupBox2.Controls.Add(Me.btnDelEmptyElement)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(444, 278)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "空要素"
        '
        'rdoEmptyElementSlash
        '
        Me.rdoEmptyElementSlash.AutoSize = True
        Me.rdoEmptyElementSlash.Location = New System.Drawing.Point(141, 16)
        Me.rdoEmptyElementSlash.Name = "rdoEmptyElementSlash"
        Me.rdoEmptyElementSlash.Size = New System.Drawing.Size(229, 16)
        Me.rdoEmptyElementSlash.TabIndex = 1
        Me.rdoEmptyElementSlash.Text = "空要素をスラッシュで判定する(読み込み時)"
        Me.rdoEmptyElementSlash.UseVisualStyleBackColor = True
        '
        'rdoEmptyElementList
        '
        Me.rdoEmptyElementList.AutoSize = True
        Me.rdoEmptyElementList.Checked = True
        Me.rdoEmptyElementList.Location = New System.Drawing.Point(12, 16)
        Me.rdoEmptyElementList.Name = "rdoEmptyElementList"
        Me.rdoEmptyElementList.Size = New System.Drawing.Size(111, 16)
        Me.rdoEmptyElementList.TabIndex = 0
        Me.rdoEmptyElementList.TabStop = True
        Me.rdoEmptyElementList.Text = "空要素を指定する"
        Me.rdoEmptyElementList.UseVisualStyleBackColor = True
        '
        'livEmptyElementList
        '
        Me.livEmptyElementList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.HeaderTag, Me.HeaderEmptyElement})
        Me.livEmptyElementList.FullRowSelect = True
        Me.livEmptyElementList.Location = New System.Drawing.Point(7, 40)
        Me.livEmptyElementList.Name = "livEmptyElementList"
        Me.livEmptyElementList.Size = New System.Drawing.Size(364, 198)
        Me.livEmptyElementList.TabIndex = 2
        Me.livEmptyElementList.UseCompatibleStateImageBehavior = False
        Me.livEmptyElementList.View = System.Windows.Forms.View.Details
        '
        'HeaderTag
        '
        Me.HeaderTag.Text = "要素"
        Me.HeaderTag.Width = 250
        '
        'HeaderEmptyElement
        '
        Me.HeaderEmptyElement.Text = "/>で閉じる"
        Me.HeaderEmptyElement.Width = 97
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 246)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 12)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "要素名"
        '
        'txtEmptyElementTag
        '
        Me.txtEmptyElementTag.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEmptyElementTag.Location = New System.Drawing.Point(74, 244)
        Me.txtEmptyElementTag.Name = "txtEmptyElementTag"
        Me.txtEmptyElementTag.Size = New System.Drawing.Size(127, 19)
        Me.txtEmptyElementTag.TabIndex = 4
        '
        'chkEmptyElementClose
        '
        Me.chkEmptyElementClose.AutoSize = True
        Me.chkEmptyElementClose.Location = New System.Drawing.Point(215, 246)
        Me.chkEmptyElementClose.Name = "chkEmptyElementClose"
        Me.chkEmptyElementClose.Size = New System.Drawing.Size(76, 16)
        Me.chkEmptyElementClose.TabIndex = 5
        Me.chkEmptyElementClose.Text = "/>で閉じる"
        Me.chkEmptyElementClose.UseVisualStyleBackColor = True
        '
        'btnAddEmptyElement
        '
        Me.btnAddEmptyElement.Location = New System.Drawing.Point(378, 238)
        Me.btnAddEmptyElement.Name = "btnAddEmptyElement"
        Me.btnAddEmptyElement.Size = New System.Drawing.Size(60, 27)
        Me.btnAddEmptyElement.TabIndex = 6
        Me.btnAddEmptyElement.Text = "追加"
        Me.btnAddEmptyElement.UseVisualStyleBackColor = True
        '
        'btnDelEmptyElement
        '
        Me.btnDelEmptyElement.Location = New System.Drawing.Point(377, 40)
        Me.btnDelEmptyElement.Name = "btnDelEmptyElement"
        Me.btnDelEmptyElement.Size = New System.Drawing.Size(60, 27)
        Me.btnDelEmptyElement.TabIndex = 3
        Me.btnDelEmptyElement.Text = "削除"
        Me.btnDelEmptyElement.UseVisualStyleBackColor = True
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.GroupBox5)
        Me.TabPage9.Controls.Add(Me.txtNoEditTagList)
        Me.TabPage9.Controls.Add(Me.Label30)
        Me.TabPage9.Location = New System.Drawing.Point(4, 22)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Size = New System.Drawing.Size(459, 347)
        Me.TabPage9.TabIndex = 4
        Me.TabPage9.Text = "設定3"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtNotBreakTagLimit)
        Me.GroupBox5.Controls.Add(Me.Label29)
        Me.GroupBox5.Controls.Add(Me.chkNotBreakTagRegexp)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Controls.Add(Me.txtNotBreakTag)
        Me.GroupBox5.Controls.Add(Me.btnAddNotBreak)
        Me.GroupBox5.Controls.Add(Me.btnDelNotBreak)
        Me.GroupBox5.Controls.Add(Me.livNotBreakList)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(444, 283)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "改行を出力しない要素リスト"
        '
        'txtNotBreakTagLimit
        '
        Me.txtNotBreakTagLimit.Location = New System.Drawing.Point(85, 251)
        Me.txtNotBreakTagLimit.MaxLength = 4
        Me.txtNotBreakTagLimit.Name = "txtNotBreakTagLimit"
        Me.txtNotBreakTagLimit.Size = New System.Drawing.Size(34, 19)
        Me.txtNotBreakTagLimit.TabIndex = 4
        Me.txtNotBreakTagLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(9, 254)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(65, 12)
        Me.Label29.TabIndex = 27
        Me.Label29.Text = "文字数条件"
        '
        'chkNotBreakTagRegexp
        '
        Me.chkNotBreakTagRegexp.AutoSize = True
        Me.chkNotBreakTagRegexp.Location = New System.Drawing.Point(246, 224)
        Me.chkNotBreakTagRegexp.Name = "chkNotBreakTagRegexp"
        Me.chkNotBreakTagRegexp.Size = New System.Drawing.Size(156, 16)
        Me.chkNotBreakTagRegexp.TabIndex = 3
        Me.chkNotBreakTagRegexp.Text = "属性も対象にして正規表現"
        Me.chkNotBreakTagRegexp.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(9, 224)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(41, 12)
        Me.Label15.TabIndex = 25
        Me.Label15.Text = "要素名"
        '
        'txtNotBreakTag
        '
        Me.txtNotBreakTag.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNotBreakTag.Location = New System.Drawing.Point(84, 221)
        Me.txtNotBreakTag.Name = "txtNotBreakTag"
        Me.txtNotBreakTag.Size = New System.Drawing.Size(147, 19)
        Me.txtNotBreakTag.TabIndex = 2
        '
        'btnAddNotBreak
        '
        Me.btnAddNotBreak.Location = New System.Drawing.Point(377, 249)
        Me.btnAddNotBreak.Name = "btnAddNotBreak"
        Me.btnAddNotBreak.Size = New System.Drawing.Size(60, 27)
        Me.btnAddNotBreak.TabIndex = 5
        Me.btnAddNotBreak.Text = "追加"
        Me.btnAddNotBreak.UseVisualStyleBackColor = True
        '
        'btnDelNotBreak
        '
        Me.btnDelNotBreak.Location = New System.Drawing.Point(377, 18)
        Me.btnDelNotBreak.Name = "btnDelNotBreak"
        Me.btnDelNotBreak.Size = New System.Drawing.Size(60, 27)
        Me.btnDelNotBreak.TabIndex = 1
        Me.btnDelNotBreak.Text = "削除"
        Me.btnDelNotBreak.UseVisualStyleBackColor = True
        '
        'livNotBreakList
        '
        Me.livNotBreakList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6, Me.ColumnHeader11, Me.ColumnHeader12})
        Me.livNotBreakList.FullRowSelect = True
        Me.livNotBreakList.Location = New System.Drawing.Point(7, 20)
        Me.livNotBreakList.Name = "livNotBreakList"
        Me.livNotBreakList.Size = New System.Drawing.Size(364, 195)
        Me.livNotBreakList.TabIndex = 0
        Me.livNotBreakList.UseCompatibleStateImageBehavior = False
        Me.livNotBreakList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "要素"
        Me.ColumnHeader6.Width = 185
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "正規表現"
        Me.ColumnHeader11.Width = 68
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "文字数条件"
        Me.ColumnHeader12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader12.Width = 85
        '
        'txtNoEditTagList
        '
        Me.txtNoEditTagList.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNoEditTagList.Location = New System.Drawing.Point(172, 301)
        Me.txtNoEditTagList.Name = "txtNoEditTagList"
        Me.txtNoEditTagList.Size = New System.Drawing.Size(277, 19)
        Me.txtNoEditTagList.TabIndex = 5
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(9, 304)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(128, 12)
        Me.Label30.TabIndex = 26
        Me.Label30.Text = "編集を行わない要素リスト"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.grpReadReplace)
        Me.TabPage3.Controls.Add(Me.Label25)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(459, 347)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "設定4"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'grpReadReplace
        '
        Me.grpReadReplace.Controls.Add(Me.rdoReadReplaceTargetAttribute)
        Me.grpReadReplace.Controls.Add(Me.Label42)
        Me.grpReadReplace.Controls.Add(Me.rdoReadReplaceTargetText)
        Me.grpReadReplace.Controls.Add(Me.grpReadRepCondition)
        Me.grpReadReplace.Controls.Add(Me.btnReadReplaceDown)
        Me.grpReadReplace.Controls.Add(Me.btnReadReplaceUp)
        Me.grpReadReplace.Controls.Add(Me.txtReadReplaceString)
        Me.grpReadReplace.Controls.Add(Me.Label32)
        Me.grpReadReplace.Controls.Add(Me.Label33)
        Me.grpReadReplace.Controls.Add(Me.txtReadReplaceTarget)
        Me.grpReadReplace.Controls.Add(Me.btnReadReplaceAdd)
        Me.grpReadReplace.Controls.Add(Me.btnReadReplaceDelete)
        Me.grpReadReplace.Controls.Add(Me.livReadReplace)
        Me.grpReadReplace.Location = New System.Drawing.Point(5, 6)
        Me.grpReadReplace.Name = "grpReadReplace"
        Me.grpReadReplace.Size = New System.Drawing.Size(444, 338)
        Me.grpReadReplace.TabIndex = 6
        Me.grpReadReplace.TabStop = False
        Me.grpReadReplace.Text = "読み込み時のテキストの置換"
        '
        'rdoReadReplaceTargetAttribute
        '
        Me.rdoReadReplaceTargetAttribute.AutoSize = True
        Me.rdoReadReplaceTargetAttribute.Location = New System.Drawing.Point(237, 206)
        Me.rdoReadReplaceTargetAttribute.Name = "rdoReadReplaceTargetAttribute"
        Me.rdoReadReplaceTargetAttribute.Size = New System.Drawing.Size(59, 16)
        Me.rdoReadReplaceTargetAttribute.TabIndex = 7
        Me.rdoReadReplaceTargetAttribute.Text = "属性値"
        Me.rdoReadReplaceTargetAttribute.UseVisualStyleBackColor = True
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(6, 208)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(53, 12)
        Me.Label42.TabIndex = 29
        Me.Label42.Text = "置換対象"
        '
        'rdoReadReplaceTargetText
        '
        Me.rdoReadReplaceTargetText.AutoSize = True
        Me.rdoReadReplaceTargetText.Checked = True
        Me.rdoReadReplaceTargetText.Location = New System.Drawing.Point(155, 206)
        Me.rdoReadReplaceTargetText.Name = "rdoReadReplaceTargetText"
        Me.rdoReadReplaceTargetText.Size = New System.Drawing.Size(59, 16)
        Me.rdoReadReplaceTargetText.TabIndex = 6
        Me.rdoReadReplaceTargetText.TabStop = True
        Me.rdoReadReplaceTargetText.Text = "テキスト"
        Me.rdoReadReplaceTargetText.UseVisualStyleBackColor = True
        '
        'grpReadRepCondition
        '
        Me.grpReadRepCondition.Controls.Add(Me.rdoReadReplaceNotMatch)
        Me.grpReadRepCondition.Controls.Add(Me.rdoReadReplaceMatch)
        Me.grpReadRepCondition.Controls.Add(Me.txtReadReplaceLevel)
        Me.grpReadRepCondition.Controls.Add(Me.Label37)
        Me.grpReadRepCondition.Controls.Add(Me.txtReadReplaceCondition)
        Me.grpReadRepCondition.Controls.Add(Me.Label36)
        Me.grpReadRepCondition.Location = New System.Drawing.Point(8, 229)
        Me.grpReadRepCondition.Name = "grpReadRepCondition"
        Me.grpReadRepCondition.Size = New System.Drawing.Size(360, 103)
        Me.grpReadRepCondition.TabIndex = 8
        Me.grpReadRepCondition.TabStop = False
        Me.grpReadRepCondition.Text = "上位タグの条件"
        '
        'rdoReadReplaceNotMatch
        '
        Me.rdoReadReplaceNotMatch.AutoSize = True
        Me.rdoReadReplaceNotMatch.Checked = True
        Me.rdoReadReplaceNotMatch.Location = New System.Drawing.Point(175, 76)
        Me.rdoReadReplaceNotMatch.Name = "rdoReadReplaceNotMatch"
        Me.rdoReadReplaceNotMatch.Size = New System.Drawing.Size(131, 16)
        Me.rdoReadReplaceNotMatch.TabIndex = 4
        Me.rdoReadReplaceNotMatch.TabStop = True
        Me.rdoReadReplaceNotMatch.Text = "見つからなかったら置換"
        Me.rdoReadReplaceNotMatch.UseVisualStyleBackColor = True
        '
        'rdoReadReplaceMatch
        '
        Me.rdoReadReplaceMatch.AutoSize = True
        Me.rdoReadReplaceMatch.Location = New System.Drawing.Point(10, 76)
        Me.rdoReadReplaceMatch.Name = "rdoReadReplaceMatch"
        Me.rdoReadReplaceMatch.Size = New System.Drawing.Size(103, 16)
        Me.rdoReadReplaceMatch.TabIndex = 3
        Me.rdoReadReplaceMatch.Text = "見つかったら置換"
        Me.rdoReadReplaceMatch.UseVisualStyleBackColor = True
        '
        'txtReadReplaceLevel
        '
        Me.txtReadReplaceLevel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtReadReplaceLevel.Location = New System.Drawing.Point(125, 47)
        Me.txtReadReplaceLevel.MaxLength = 3
        Me.txtReadReplaceLevel.Name = "txtReadReplaceLevel"
        Me.txtReadReplaceLevel.Size = New System.Drawing.Size(55, 19)
        Me.txtReadReplaceLevel.TabIndex = 2
        Me.txtReadReplaceLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(6, 50)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(58, 12)
        Me.Label37.TabIndex = 32
        Me.Label37.Text = "対象レベル"
        '
        'txtReadReplaceCondition
        '
        Me.txtReadReplaceCondition.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtReadReplaceCondition.Location = New System.Drawing.Point(125, 18)
        Me.txtReadReplaceCondition.Name = "txtReadReplaceCondition"
        Me.txtReadReplaceCondition.Size = New System.Drawing.Size(229, 19)
        Me.txtReadReplaceCondition.TabIndex = 1
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(6, 21)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(85, 12)
        Me.Label36.TabIndex = 30
        Me.Label36.Text = "条件(正規表現)"
        '
        'btnReadReplaceDown
        '
        Me.btnReadReplaceDown.Location = New System.Drawing.Point(377, 76)
        Me.btnReadReplaceDown.Name = "btnReadReplaceDown"
        Me.btnReadReplaceDown.Size = New System.Drawing.Size(59, 27)
        Me.btnReadReplaceDown.TabIndex = 3
        Me.btnReadReplaceDown.Text = "下へ"
        Me.btnReadReplaceDown.UseVisualStyleBackColor = True
        '
        'btnReadReplaceUp
        '
        Me.btnReadReplaceUp.Location = New System.Drawing.Point(377, 47)
        Me.btnReadReplaceUp.Name = "btnReadReplaceUp"
        Me.btnReadReplaceUp.Size = New System.Drawing.Size(59, 27)
        Me.btnReadReplaceUp.TabIndex = 2
        Me.btnReadReplaceUp.Text = "上へ"
        Me.btnReadReplaceUp.UseVisualStyleBackColor = True
        '
        'txtReadReplaceString
        '
        Me.txtReadReplaceString.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtReadReplaceString.Location = New System.Drawing.Point(155, 174)
        Me.txtReadReplaceString.Name = "txtReadReplaceString"
        Me.txtReadReplaceString.Size = New System.Drawing.Size(212, 19)
        Me.txtReadReplaceString.TabIndex = 5
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(6, 177)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(65, 12)
        Me.Label32.TabIndex = 27
        Me.Label32.Text = "置換文字列"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(6, 146)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(123, 12)
        Me.Label33.TabIndex = 25
        Me.Label33.Text = "対象文字列(正規表現）"
        '
        'txtReadReplaceTarget
        '
        Me.txtReadReplaceTarget.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtReadReplaceTarget.Location = New System.Drawing.Point(155, 144)
        Me.txtReadReplaceTarget.Name = "txtReadReplaceTarget"
        Me.txtReadReplaceTarget.Size = New System.Drawing.Size(212, 19)
        Me.txtReadReplaceTarget.TabIndex = 4
        '
        'btnReadReplaceAdd
        '
        Me.btnReadReplaceAdd.Location = New System.Drawing.Point(377, 303)
        Me.btnReadReplaceAdd.Name = "btnReadReplaceAdd"
        Me.btnReadReplaceAdd.Size = New System.Drawing.Size(59, 27)
        Me.btnReadReplaceAdd.TabIndex = 9
        Me.btnReadReplaceAdd.Text = "追加"
        Me.btnReadReplaceAdd.UseVisualStyleBackColor = True
        '
        'btnReadReplaceDelete
        '
        Me.btnReadReplaceDelete.Location = New System.Drawing.Point(377, 18)
        Me.btnReadReplaceDelete.Name = "btnReadReplaceDelete"
        Me.btnReadReplaceDelete.Size = New System.Drawing.Size(59, 27)
        Me.btnReadReplaceDelete.TabIndex = 1
        Me.btnReadReplaceDelete.Text = "削除"
        Me.btnReadReplaceDelete.UseVisualStyleBackColor = True
        '
        'livReadReplace
        '
        Me.livReadReplace.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader13, Me.ColumnHeader14, Me.ColumnHeader25, Me.ColumnHeader19, Me.ColumnHeader20})
        Me.livReadReplace.FullRowSelect = True
        Me.livReadReplace.Location = New System.Drawing.Point(4, 18)
        Me.livReadReplace.Name = "livReadReplace"
        Me.livReadReplace.Size = New System.Drawing.Size(367, 118)
        Me.livReadReplace.TabIndex = 0
        Me.livReadReplace.UseCompatibleStateImageBehavior = False
        Me.livReadReplace.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "対象文字列"
        Me.ColumnHeader13.Width = 83
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "置換文字列"
        Me.ColumnHeader14.Width = 89
        '
        'ColumnHeader25
        '
        Me.ColumnHeader25.Text = "置換対象"
        '
        'ColumnHeader19
        '
        Me.ColumnHeader19.Text = "条件"
        Me.ColumnHeader19.Width = 49
        '
        'ColumnHeader20
        '
        Me.ColumnHeader20.Text = "対象レベル"
        Me.ColumnHeader20.Width = 68
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(11, 18)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(206, 12)
        Me.Label25.TabIndex = 7
        Me.Label25.Text = "上級者向け設定が非表示になっています。"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.grpWriteReplace)
        Me.TabPage4.Controls.Add(Me.Label46)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(459, 347)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "設定5"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'grpWriteReplace
        '
        Me.grpWriteReplace.Controls.Add(Me.rdoWriteReplaceTargetAttribute)
        Me.grpWriteReplace.Controls.Add(Me.Label43)
        Me.grpWriteReplace.Controls.Add(Me.rdoWriteReplaceTargetText)
        Me.grpWriteReplace.Controls.Add(Me.grpWriteRepCondition)
        Me.grpWriteReplace.Controls.Add(Me.btnWriteReplaceDown)
        Me.grpWriteReplace.Controls.Add(Me.btnWriteReplaceUp)
        Me.grpWriteReplace.Controls.Add(Me.txtWriteReplaceString)
        Me.grpWriteReplace.Controls.Add(Me.Label34)
        Me.grpWriteReplace.Controls.Add(Me.Label35)
        Me.grpWriteReplace.Controls.Add(Me.txtWriteReplaceTarget)
        Me.grpWriteReplace.Controls.Add(Me.btnWriteReplaceAdd)
        Me.grpWriteReplace.Controls.Add(Me.btnWriteReplaceDelete)
        Me.grpWriteReplace.Controls.Add(Me.livWriteReplace)
        Me.grpWriteReplace.Location = New System.Drawing.Point(5, 6)
        Me.grpWriteReplace.Name = "grpWriteReplace"
        Me.grpWriteReplace.Size = New System.Drawing.Size(444, 338)
        Me.grpWriteReplace.TabIndex = 7
        Me.grpWriteReplace.TabStop = False
        Me.grpWriteReplace.Text = "書き込み時のテキストの置換"
        '
        'rdoWriteReplaceTargetAttribute
        '
        Me.rdoWriteReplaceTargetAttribute.AutoSize = True
        Me.rdoWriteReplaceTargetAttribute.Location = New System.Drawing.Point(237, 206)
        Me.rdoWriteReplaceTargetAttribute.Name = "rdoWriteReplaceTargetAttribute"
        Me.rdoWriteReplaceTargetAttribute.Size = New System.Drawing.Size(59, 16)
        Me.rdoWriteReplaceTargetAttribute.TabIndex = 31
        Me.rdoWriteReplaceTargetAttribute.Text = "属性値"
        Me.rdoWriteReplaceTargetAttribute.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(6, 208)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(53, 12)
        Me.Label43.TabIndex = 32
        Me.Label43.Text = "置換対象"
        '
        'rdoWriteReplaceTargetText
        '
        Me.rdoWriteReplaceTargetText.AutoSize = True
        Me.rdoWriteReplaceTargetText.Checked = True
        Me.rdoWriteReplaceTargetText.Location = New System.Drawing.Point(155, 206)
        Me.rdoWriteReplaceTargetText.Name = "rdoWriteReplaceTargetText"
        Me.rdoWriteReplaceTargetText.Size = New System.Drawing.Size(59, 16)
        Me.rdoWriteReplaceTargetText.TabIndex = 30
        Me.rdoWriteReplaceTargetText.TabStop = True
        Me.rdoWriteReplaceTargetText.Text = "テキスト"
        Me.rdoWriteReplaceTargetText.UseVisualStyleBackColor = True
        '
        'grpWriteRepCondition
        '
        Me.grpWriteRepCondition.Controls.Add(Me.rdoWriteReplaceNotMatch)
        Me.grpWriteRepCondition.Controls.Add(Me.rdoWriteReplaceMatch)
        Me.grpWriteRepCondition.Controls.Add(Me.txtWriteReplaceLevel)
        Me.grpWriteRepCondition.Controls.Add(Me.Label38)
        Me.grpWriteRepCondition.Controls.Add(Me.txtWriteReplaceCondition)
        Me.grpWriteRepCondition.Controls.Add(Me.Label39)
        Me.grpWriteRepCondition.Location = New System.Drawing.Point(8, 229)
        Me.grpWriteRepCondition.Name = "grpWriteRepCondition"
        Me.grpWriteRepCondition.Size = New System.Drawing.Size(360, 103)
        Me.grpWriteRepCondition.TabIndex = 6
        Me.grpWriteRepCondition.TabStop = False
        Me.grpWriteRepCondition.Text = "上位タグの条件"
        '
        'rdoWriteReplaceNotMatch
        '
        Me.rdoWriteReplaceNotMatch.AutoSize = True
        Me.rdoWriteReplaceNotMatch.Checked = True
        Me.rdoWriteReplaceNotMatch.Location = New System.Drawing.Point(175, 76)
        Me.rdoWriteReplaceNotMatch.Name = "rdoWriteReplaceNotMatch"
        Me.rdoWriteReplaceNotMatch.Size = New System.Drawing.Size(131, 16)
        Me.rdoWriteReplaceNotMatch.TabIndex = 4
        Me.rdoWriteReplaceNotMatch.TabStop = True
        Me.rdoWriteReplaceNotMatch.Text = "見つからなかったら置換"
        Me.rdoWriteReplaceNotMatch.UseVisualStyleBackColor = True
        '
        'rdoWriteReplaceMatch
        '
        Me.rdoWriteReplaceMatch.AutoSize = True
        Me.rdoWriteReplaceMatch.Location = New System.Drawing.Point(10, 76)
        Me.rdoWriteReplaceMatch.Name = "rdoWriteReplaceMatch"
        Me.rdoWriteReplaceMatch.Size = New System.Drawing.Size(103, 16)
        Me.rdoWriteReplaceMatch.TabIndex = 3
        Me.rdoWriteReplaceMatch.Text = "見つかったら置換"
        Me.rdoWriteReplaceMatch.UseVisualStyleBackColor = True
        '
        'txtWriteReplaceLevel
        '
        Me.txtWriteReplaceLevel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWriteReplaceLevel.Location = New System.Drawing.Point(125, 47)
        Me.txtWriteReplaceLevel.MaxLength = 3
        Me.txtWriteReplaceLevel.Name = "txtWriteReplaceLevel"
        Me.txtWriteReplaceLevel.Size = New System.Drawing.Size(55, 19)
        Me.txtWriteReplaceLevel.TabIndex = 2
        Me.txtWriteReplaceLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(6, 50)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(58, 12)
        Me.Label38.TabIndex = 32
        Me.Label38.Text = "対象レベル"
        '
        'txtWriteReplaceCondition
        '
        Me.txtWriteReplaceCondition.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWriteReplaceCondition.Location = New System.Drawing.Point(125, 18)
        Me.txtWriteReplaceCondition.Name = "txtWriteReplaceCondition"
        Me.txtWriteReplaceCondition.Size = New System.Drawing.Size(229, 19)
        Me.txtWriteReplaceCondition.TabIndex = 1
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(6, 21)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(85, 12)
        Me.Label39.TabIndex = 30
        Me.Label39.Text = "条件(正規表現)"
        '
        'btnWriteReplaceDown
        '
        Me.btnWriteReplaceDown.Location = New System.Drawing.Point(377, 76)
        Me.btnWriteReplaceDown.Name = "btnWriteReplaceDown"
        Me.btnWriteReplaceDown.Size = New System.Drawing.Size(59, 27)
        Me.btnWriteReplaceDown.TabIndex = 3
        Me.btnWriteReplaceDown.Text = "下へ"
        Me.btnWriteReplaceDown.UseVisualStyleBackColor = True
        '
        'btnWriteReplaceUp
        '
        Me.btnWriteReplaceUp.Location = New System.Drawing.Point(377, 47)
        Me.btnWriteReplaceUp.Name = "btnWriteReplaceUp"
        Me.btnWriteReplaceUp.Size = New System.Drawing.Size(59, 27)
        Me.btnWriteReplaceUp.TabIndex = 2
        Me.btnWriteReplaceUp.Text = "上へ"
        Me.btnWriteReplaceUp.UseVisualStyleBackColor = True
        '
        'txtWriteReplaceString
        '
        Me.txtWriteReplaceString.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWriteReplaceString.Location = New System.Drawing.Point(155, 174)
        Me.txtWriteReplaceString.Name = "txtWriteReplaceString"
        Me.txtWriteReplaceString.Size = New System.Drawing.Size(212, 19)
        Me.txtWriteReplaceString.TabIndex = 5
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(6, 177)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(65, 12)
        Me.Label34.TabIndex = 27
        Me.Label34.Text = "置換文字列"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(6, 146)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(123, 12)
        Me.Label35.TabIndex = 25
        Me.Label35.Text = "対象文字列(正規表現）"
        '
        'txtWriteReplaceTarget
        '
        Me.txtWriteReplaceTarget.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWriteReplaceTarget.Location = New System.Drawing.Point(155, 144)
        Me.txtWriteReplaceTarget.Name = "txtWriteReplaceTarget"
        Me.txtWriteReplaceTarget.Size = New System.Drawing.Size(212, 19)
        Me.txtWriteReplaceTarget.TabIndex = 4
        '
        'btnWriteReplaceAdd
        '
        Me.btnWriteReplaceAdd.Location = New System.Drawing.Point(377, 303)
        Me.btnWriteReplaceAdd.Name = "btnWriteReplaceAdd"
        Me.btnWriteReplaceAdd.Size = New System.Drawing.Size(59, 27)
        Me.btnWriteReplaceAdd.TabIndex = 7
        Me.btnWriteReplaceAdd.Text = "追加"
        Me.btnWriteReplaceAdd.UseVisualStyleBackColor = True
        '
        'btnWriteReplaceDelete
        '
        Me.btnWriteReplaceDelete.Location = New System.Drawing.Point(377, 18)
        Me.btnWriteReplaceDelete.Name = "btnWriteReplaceDelete"
        Me.btnWriteReplaceDelete.Size = New System.Drawing.Size(59, 27)
        Me.btnWriteReplaceDelete.TabIndex = 1
        Me.btnWriteReplaceDelete.Text = "削除"
        Me.btnWriteReplaceDelete.UseVisualStyleBackColor = True
        '
        'livWriteReplace
        '
        Me.livWriteReplace.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader15, Me.ColumnHeader16, Me.ColumnHeader26, Me.ColumnHeader17, Me.ColumnHeader18})
        Me.livWriteReplace.FullRowSelect = True
        Me.livWriteReplace.Location = New System.Drawing.Point(4, 18)
        Me.livWriteReplace.MultiSelect = False
        Me.livWriteReplace.Name = "livWriteReplace"
        Me.livWriteReplace.Size = New System.Drawing.Size(367, 118)
        Me.livWriteReplace.TabIndex = 0
        Me.livWriteReplace.UseCompatibleStateImageBehavior = False
        Me.livWriteReplace.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = "対象文字列"
        Me.ColumnHeader15.Width = 87
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Text = "置換文字列"
        Me.ColumnHeader16.Width = 87
        '
        'ColumnHeader26
        '
        Me.ColumnHeader26.Text = "置換対象"
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Text = "条件"
        Me.ColumnHeader17.Width = 51
        '
        'ColumnHeader18
        '
        Me.ColumnHeader18.Text = "対象レベル"
        Me.ColumnHeader18.Width = 68
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(11, 18)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(206, 12)
        Me.Label46.TabIndex = 8
        Me.Label46.Text = "上級者向け設定が非表示になっています。"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Gray
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(3, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label2.Size = New System.Drawing.Size(467, 18)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "マークアップ入出力設定"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelTreeSetting
        '
        Me.PanelTreeSetting.Controls.Add(Me.txtTreeDispLength)
        Me.PanelTreeSetting.Controls.Add(Me.Label52)
        Me.PanelTreeSetting.Controls.Add(Me.chkTreeInsertFocus)
        Me.PanelTreeSetting.Controls.Add(Me.GroupBox3)
        Me.PanelTreeSetting.Controls.Add(Me.Label6)
        Me.PanelTreeSetting.Location = New System.Drawing.Point(14, 21)
        Me.PanelTreeSetting.Name = "PanelTreeSetting"
        Me.PanelTreeSetting.Size = New System.Drawing.Size(470, 288)
        Me.PanelTreeSetting.TabIndex = 3
        '
        'txtTreeDispLength
        '
        Me.txtTreeDispLength.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTreeDispLength.Location = New System.Drawing.Point(86, 204)
        Me.txtTreeDispLength.MaxLength = 3
        Me.txtTreeDispLength.Name = "txtTreeDispLength"
        Me.txtTreeDispLength.Size = New System.Drawing.Size(30, 19)
        Me.txtTreeDispLength.TabIndex = 24
        Me.txtTreeDispLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(12, 207)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(65, 12)
        Me.Label52.TabIndex = 24
        Me.Label52.Text = "表示文字数"
        '
        'chkTreeInsertFocus
        '
        Me.chkTreeInsertFocus.AutoSize = True
        Me.chkTreeInsertFocus.Location = New System.Drawing.Point(14, 177)
        Me.chkTreeInsertFocus.Name = "chkTreeInsertFocus"
        Me.chkTreeInsertFocus.Size = New System.Drawing.Size(260, 16)
        Me.chkTreeInsertFocus.TabIndex = 23
        Me.chkTreeInsertFocus.Text = "ノードの挿入時に入力エリアにフォーカスを移動する"
        Me.chkTreeInsertFocus.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.txtTreeAttributeCondition)
        Me.GroupBox3.Controls.Add(Me.livTreeAttributeList)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.txtTreeAttributeName)
        Me.GroupBox3.Controls.Add(Me.btnAddTreeAttribute)
        Me.GroupBox3.Controls.Add(Me.btnDelTreeAttribute)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 35)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(457, 135)
        Me.GroupBox3.TabIndex = 22
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "表示属性リスト"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(195, 106)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 12)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "要素条件"
        '
        'txtTreeAttributeCondition
        '
        Me.txtTreeAttributeCondition.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTreeAttributeCondition.Location = New System.Drawing.Point(275, 103)
        Me.txtTreeAttributeCondition.Name = "txtTreeAttributeCondition"
        Me.txtTreeAttributeCondition.Size = New System.Drawing.Size(107, 19)
        Me.txtTreeAttributeCondition.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtTreeAttributeCondition, "すべてのタグを指定する場合は.+を入力します")
        '
        'livTreeAttributeList
        '
        Me.livTreeAttributeList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.livTreeAttributeList.Location = New System.Drawing.Point(6, 18)
        Me.livTreeAttributeList.Name = "livTreeAttributeList"
        Me.livTreeAttributeList.Size = New System.Drawing.Size(380, 75)
        Me.livTreeAttributeList.TabIndex = 0
        Me.livTreeAttributeList.UseCompatibleStateImageBehavior = False
        Me.livTreeAttributeList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "属性名"
        Me.ColumnHeader1.Width = 201
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "条件"
        Me.ColumnHeader2.Width = 165
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 106)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 12)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "属性名"
        '
        'txtTreeAttributeName
        '
        Me.txtTreeAttributeName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTreeAttributeName.Location = New System.Drawing.Point(78, 103)
        Me.txtTreeAttributeName.Name = "txtTreeAttributeName"
        Me.txtTreeAttributeName.Size = New System.Drawing.Size(107, 19)
        Me.txtTreeAttributeName.TabIndex = 2
        Me.txtTreeAttributeName.Text = "id"
        Me.ToolTip1.SetToolTip(Me.txtTreeAttributeName, "全属性を指定する場合は*を入力します。")
        '
        'btnAddTreeAttribute
        '
        Me.btnAddTreeAttribute.Location = New System.Drawing.Point(391, 99)
        Me.btnAddTreeAttribute.Name = "btnAddTreeAttribute"
        Me.btnAddTreeAttribute.Size = New System.Drawing.Size(60, 27)
        Me.btnAddTreeAttribute.TabIndex = 4
        Me.btnAddTreeAttribute.Text = "追加"
        Me.btnAddTreeAttribute.UseVisualStyleBackColor = True
        '
        'btnDelTreeAttribute
        '
        Me.btnDelTreeAttribute.Location = New System.Drawing.Point(391, 18)
        Me.btnDelTreeAttribute.Name = "btnDelTreeAttribute"
        Me.btnDelTreeAttribute.Size = New System.Drawing.Size(60, 27)
        Me.btnDelTreeAttribute.TabIndex = 1
        Me.btnDelTreeAttribute.Text = "削除"
        Me.btnDelTreeAttribute.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Gray
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(3, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label6.Size = New System.Drawing.Size(467, 18)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "マークアップツリー設定"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelSettingType
        '
        Me.PanelSettingType.Controls.Add(Me.tabSettingType)
        Me.PanelSettingType.Controls.Add(Me.Label9)
        Me.PanelSettingType.Location = New System.Drawing.Point(127, 654)
        Me.PanelSettingType.Name = "PanelSettingType"
        Me.PanelSettingType.Size = New System.Drawing.Size(485, 417)
        Me.PanelSettingType.TabIndex = 4
        '
        'tabSettingType
        '
        Me.tabSettingType.Controls.Add(Me.TabPage5)
        Me.tabSettingType.Controls.Add(Me.TabPage6)
        Me.tabSettingType.Location = New System.Drawing.Point(5, 34)
        Me.tabSettingType.Name = "tabSettingType"
        Me.tabSettingType.SelectedIndex = 0
        Me.tabSettingType.Size = New System.Drawing.Size(463, 373)
        Me.tabSettingType.TabIndex = 13
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.chkMarkupStyle)
        Me.TabPage5.Controls.Add(Me.chkMarkupExclamation)
        Me.TabPage5.Controls.Add(Me.chkMarkupPhp)
        Me.TabPage5.Controls.Add(Me.chkMarkupScript)
        Me.TabPage5.Controls.Add(Me.chkMarkupQuestion)
        Me.TabPage5.Controls.Add(Me.chkMarkupAsp)
        Me.TabPage5.Controls.Add(Me.chkMarkupConditionalSelction)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(455, 347)
        Me.TabPage5.TabIndex = 0
        Me.TabPage5.Text = "設定1"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'chkMarkupStyle
        '
        Me.chkMarkupStyle.AutoSize = True
        Me.chkMarkupStyle.Location = New System.Drawing.Point(6, 6)
        Me.chkMarkupStyle.Name = "chkMarkupStyle"
        Me.chkMarkupStyle.Size = New System.Drawing.Size(110, 16)
        Me.chkMarkupStyle.TabIndex = 0
        Me.chkMarkupStyle.Text = "STYLEを識別する"
        Me.chkMarkupStyle.UseVisualStyleBackColor = True
        '
        'chkMarkupExclamation
        '
        Me.chkMarkupExclamation.AutoSize = True
        Me.chkMarkupExclamation.Location = New System.Drawing.Point(6, 130)
        Me.chkMarkupExclamation.Name = "chkMarkupExclamation"
        Me.chkMarkupExclamation.Size = New System.Drawing.Size(137, 16)
        Me.chkMarkupExclamation.TabIndex = 4
        Me.chkMarkupExclamation.Text = "<!xxx >宣言を識別する"
        Me.chkMarkupExclamation.UseVisualStyleBackColor = True
        '
        'chkMarkupPhp
        '
        Me.chkMarkupPhp.AutoSize = True
        Me.chkMarkupPhp.Location = New System.Drawing.Point(6, 99)
        Me.chkMarkupPhp.Name = "chkMarkupPhp"
        Me.chkMarkupPhp.Size = New System.Drawing.Size(98, 16)
        Me.chkMarkupPhp.TabIndex = 3
        Me.chkMarkupPhp.Text = "PHPを識別する"
        Me.chkMarkupPhp.UseVisualStyleBackColor = True
        '
        'chkMarkupScript
        '
        Me.chkMarkupScript.AutoSize = True
        Me.chkMarkupScript.Location = New System.Drawing.Point(6, 37)
        Me.chkMarkupScript.Name = "chkMarkupScript"
        Me.chkMarkupScript.Size = New System.Drawing.Size(116, 16)
        Me.chkMarkupScript.TabIndex = 1
        Me.chkMarkupScript.Text = "SCRIPTを識別する"
        Me.chkMarkupScript.UseVisualStyleBackColor = True
        '
        'chkMarkupQuestion
        '
        Me.chkMarkupQuestion.AutoSize = True
        Me.chkMarkupQuestion.Location = New System.Drawing.Point(6, 161)
        Me.chkMarkupQuestion.Name = "chkMarkupQuestion"
        Me.chkMarkupQuestion.Size = New System.Drawing.Size(144, 16)
        Me.chkMarkupQuestion.TabIndex = 5
        Me.chkMarkupQuestion.Text = "<?xxx ?>宣言を識別する"
        Me.chkMarkupQuestion.UseVisualStyleBackColor = True
        '
        'chkMarkupAsp
        '
        Me.chkMarkupAsp.AutoSize = True
        Me.chkMarkupAsp.Location = New System.Drawing.Point(6, 68)
        Me.chkMarkupAsp.Name = "chkMarkupAsp"
        Me.chkMarkupAsp.Size = New System.Drawing.Size(98, 16)
        Me.chkMarkupAsp.TabIndex = 2
        Me.chkMarkupAsp.Text = "ASPを識別する"
        Me.chkMarkupAsp.UseVisualStyleBackColor = True
        '
        'chkMarkupConditionalSelction
        '
        Me.chkMarkupConditionalSelction.AutoSize = True
        Me.chkMarkupConditionalSelction.Location = New System.Drawing.Point(6, 192)
        Me.chkMarkupConditionalSelction.Name = "chkMarkupConditionalSelction"
        Me.chkMarkupConditionalSelction.Size = New System.Drawing.Size(107, 16)
        Me.chkMarkupConditionalSelction.TabIndex = 6
        Me.chkMarkupConditionalSelction.Text = "<![ ]]>を識別する"
        Me.chkMarkupConditionalSelction.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox18)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(455, 347)
        Me.TabPage6.TabIndex = 1
        Me.TabPage6.Text = "設定2"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.btnColorSelect)
        Me.GroupBox18.Controls.Add(Me.lblTargetColor)
        Me.GroupBox18.Controls.Add(Me.lblColorTarget)
        Me.GroupBox18.Controls.Add(Me.Label40)
        Me.GroupBox18.Controls.Add(Me.Label41)
        Me.GroupBox18.Controls.Add(Me.livColorList)
        Me.GroupBox18.Location = New System.Drawing.Point(5, 6)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(444, 211)
        Me.GroupBox18.TabIndex = 5
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "カラー定義"
        '
        'btnColorSelect
        '
        Me.btnColorSelect.Location = New System.Drawing.Point(120, 174)
        Me.btnColorSelect.Name = "btnColorSelect"
        Me.btnColorSelect.Size = New System.Drawing.Size(60, 27)
        Me.btnColorSelect.TabIndex = 1
        Me.btnColorSelect.Text = "色選択"
        Me.btnColorSelect.UseVisualStyleBackColor = True
        '
        'lblTargetColor
        '
        Me.lblTargetColor.BackColor = System.Drawing.Color.White
        Me.lblTargetColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTargetColor.Location = New System.Drawing.Point(64, 175)
        Me.lblTargetColor.Name = "lblTargetColor"
        Me.lblTargetColor.Size = New System.Drawing.Size(50, 25)
        Me.lblTargetColor.TabIndex = 29
        '
        'lblColorTarget
        '
        Me.lblColorTarget.AutoSize = True
        Me.lblColorTarget.Location = New System.Drawing.Point(43, 151)
        Me.lblColorTarget.Name = "lblColorTarget"
        Me.lblColorTarget.Size = New System.Drawing.Size(41, 12)
        Me.lblColorTarget.TabIndex = 28
        Me.lblColorTarget.Text = "未選択"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(9, 181)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(32, 12)
        Me.Label40.TabIndex = 27
        Me.Label40.Text = "カラー"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(9, 151)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(31, 12)
        Me.Label41.TabIndex = 25
        Me.Label41.Text = "対象:"
        '
        'livColorList
        '
        Me.livColorList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader21, Me.ColumnHeader22})
        Me.livColorList.Location = New System.Drawing.Point(5, 18)
        Me.livColorList.Name = "livColorList"
        Me.livColorList.Size = New System.Drawing.Size(434, 124)
        Me.livColorList.TabIndex = 0
        Me.livColorList.UseCompatibleStateImageBehavior = False
        Me.livColorList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader21
        '
        Me.ColumnHeader21.Text = "対象"
        Me.ColumnHeader21.Width = 251
        '
        'ColumnHeader22
        '
        Me.ColumnHeader22.Text = "カラー"
        Me.ColumnHeader22.Width = 100
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Gray
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(3, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label9.Size = New System.Drawing.Size(467, 18)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "タイプ別設定"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelWord
        '
        Me.PanelWord.Controls.Add(Me.chkPropertyOfWord)
        Me.PanelWord.Controls.Add(Me.chkTagOfWord)
        Me.PanelWord.Controls.Add(Me.Label16)
        Me.PanelWord.Controls.Add(Me.txtPropertyOfWord)
        Me.PanelWord.Controls.Add(Me.Label17)
        Me.PanelWord.Controls.Add(Me.txtTagOfWord)
        Me.PanelWord.Controls.Add(Me.Label18)
        Me.PanelWord.Location = New System.Drawing.Point(152, 617)
        Me.PanelWord.Name = "PanelWord"
        Me.PanelWord.Size = New System.Drawing.Size(486, 376)
        Me.PanelWord.TabIndex = 6
        '
        'chkPropertyOfWord
        '
        Me.chkPropertyOfWord.AutoSize = True
        Me.chkPropertyOfWord.Location = New System.Drawing.Point(135, 119)
        Me.chkPropertyOfWord.Name = "chkPropertyOfWord"
        Me.chkPropertyOfWord.Size = New System.Drawing.Size(122, 16)
        Me.chkPropertyOfWord.TabIndex = 27
        Me.chkPropertyOfWord.Text = "属性名を検索しない"
        Me.chkPropertyOfWord.UseVisualStyleBackColor = True
        '
        'chkTagOfWord
        '
        Me.chkTagOfWord.AutoSize = True
        Me.chkTagOfWord.Location = New System.Drawing.Point(135, 64)
        Me.chkTagOfWord.Name = "chkTagOfWord"
        Me.chkTagOfWord.Size = New System.Drawing.Size(115, 16)
        Me.chkTagOfWord.TabIndex = 26
        Me.chkTagOfWord.Text = "タグ名を検索しない"
        Me.chkTagOfWord.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(11, 97)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(89, 12)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = "属性名検索条件"
        '
        'txtPropertyOfWord
        '
        Me.txtPropertyOfWord.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPropertyOfWord.Location = New System.Drawing.Point(133, 94)
        Me.txtPropertyOfWord.Name = "txtPropertyOfWord"
        Me.txtPropertyOfWord.Size = New System.Drawing.Size(308, 19)
        Me.txtPropertyOfWord.TabIndex = 1
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(11, 42)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(82, 12)
        Me.Label17.TabIndex = 25
        Me.Label17.Text = "タグ名検索条件"
        '
        'txtTagOfWord
        '
        Me.txtTagOfWord.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTagOfWord.Location = New System.Drawing.Point(133, 39)
        Me.txtTagOfWord.Name = "txtTagOfWord"
        Me.txtTagOfWord.Size = New System.Drawing.Size(308, 19)
        Me.txtTagOfWord.TabIndex = 0
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Gray
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(3, 9)
        Me.Label18.Name = "Label18"
        Me.Label18.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label18.Size = New System.Drawing.Size(467, 18)
        Me.Label18.TabIndex = 12
        Me.Label18.Text = "マークアップ単語設定"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelCssWord
        '
        Me.PanelCssWord.Controls.Add(Me.chkCssPropertyOfWord)
        Me.PanelCssWord.Controls.Add(Me.Label23)
        Me.PanelCssWord.Controls.Add(Me.txtCssPropertyOfWord)
        Me.PanelCssWord.Controls.Add(Me.Label26)
        Me.PanelCssWord.Location = New System.Drawing.Point(179, 591)
        Me.PanelCssWord.Name = "PanelCssWord"
        Me.PanelCssWord.Size = New System.Drawing.Size(486, 376)
        Me.PanelCssWord.TabIndex = 10
        '
        'chkCssPropertyOfWord
        '
        Me.chkCssPropertyOfWord.AutoSize = True
        Me.chkCssPropertyOfWord.Location = New System.Drawing.Point(170, 64)
        Me.chkCssPropertyOfWord.Name = "chkCssPropertyOfWord"
        Me.chkCssPropertyOfWord.Size = New System.Drawing.Size(142, 16)
        Me.chkCssPropertyOfWord.TabIndex = 28
        Me.chkCssPropertyOfWord.Text = "プロパティ名を検索しない"
        Me.chkCssPropertyOfWord.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(11, 42)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(109, 12)
        Me.Label23.TabIndex = 25
        Me.Label23.Text = "プロパティ名検索条件"
        '
        'txtCssPropertyOfWord
        '
        Me.txtCssPropertyOfWord.Location = New System.Drawing.Point(170, 39)
        Me.txtCssPropertyOfWord.Name = "txtCssPropertyOfWord"
        Me.txtCssPropertyOfWord.Size = New System.Drawing.Size(288, 19)
        Me.txtCssPropertyOfWord.TabIndex = 2
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.Color.Gray
        Me.Label26.ForeColor = System.Drawing.Color.White
        Me.Label26.Location = New System.Drawing.Point(3, 9)
        Me.Label26.Name = "Label26"
        Me.Label26.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label26.Size = New System.Drawing.Size(467, 18)
        Me.Label26.TabIndex = 12
        Me.Label26.Text = "CSS単語設定"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelSettingTypeList
        '
        Me.PanelSettingTypeList.Controls.Add(Me.GroupBox4)
        Me.PanelSettingTypeList.Controls.Add(Me.cboSettingTypeStartup)
        Me.PanelSettingTypeList.Controls.Add(Me.Label10)
        Me.PanelSettingTypeList.Controls.Add(Me.btnAddSetting)
        Me.PanelSettingTypeList.Controls.Add(Me.Label1)
        Me.PanelSettingTypeList.Location = New System.Drawing.Point(208, 552)
        Me.PanelSettingTypeList.Name = "PanelSettingTypeList"
        Me.PanelSettingTypeList.Size = New System.Drawing.Size(483, 366)
        Me.PanelSettingTypeList.TabIndex = 1
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cboSettingTypeSearchTarget)
        Me.GroupBox4.Controls.Add(Me.chkSettingTypeSearchIgnoreCase)
        Me.GroupBox4.Controls.Add(Me.btnSettingTypeAutoSelectDown)
        Me.GroupBox4.Controls.Add(Me.btnSettingTypeAutoSelectUp)
        Me.GroupBox4.Controls.Add(Me.chkSettingTypeSearchRegexp)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.cboSettingTypeSearchSettingType)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.txtSettingTypeSearchString)
        Me.GroupBox4.Controls.Add(Me.livSettingTypeAutoSelectList)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.btnSettingTypeAutoSelectAdd)
        Me.GroupBox4.Controls.Add(Me.btnSettingTypeAutoSelectDelete)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 106)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(458, 245)
        Me.GroupBox4.TabIndex = 23
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "自動タイプ別設定選択"
        '
        'cboSettingTypeSearchTarget
        '
        Me.cboSettingTypeSearchTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSettingTypeSearchTarget.FormattingEnabled = True
        Me.cboSettingTypeSearchTarget.Location = New System.Drawing.Point(81, 156)
        Me.cboSettingTypeSearchTarget.Name = "cboSettingTypeSearchTarget"
        Me.cboSettingTypeSearchTarget.Size = New System.Drawing.Size(161, 20)
        Me.cboSettingTypeSearchTarget.TabIndex = 4
        '
        'chkSettingTypeSearchIgnoreCase
        '
        Me.chkSettingTypeSearchIgnoreCase.AutoSize = True
        Me.chkSettingTypeSearchIgnoreCase.Location = New System.Drawing.Point(174, 216)
        Me.chkSettingTypeSearchIgnoreCase.Name = "chkSettingTypeSearchIgnoreCase"
        Me.chkSettingTypeSearchIgnoreCase.Size = New System.Drawing.Size(158, 16)
        Me.chkSettingTypeSearchIgnoreCase.TabIndex = 8
        Me.chkSettingTypeSearchIgnoreCase.Text = "大文字小文字を区別しない"
        Me.chkSettingTypeSearchIgnoreCase.UseVisualStyleBackColor = True
        '
        'btnSettingTypeAutoSelectDown
        '
        Me.btnSettingTypeAutoSelectDown.Location = New System.Drawing.Point(393, 76)
        Me.btnSettingTypeAutoSelectDown.Name = "btnSettingTypeAutoSelectDown"
        Me.btnSettingTypeAutoSelectDown.Size = New System.Drawing.Size(60, 27)
        Me.btnSettingTypeAutoSelectDown.TabIndex = 3
        Me.btnSettingTypeAutoSelectDown.Text = "下へ"
        Me.btnSettingTypeAutoSelectDown.UseVisualStyleBackColor = True
        '
        'btnSettingTypeAutoSelectUp
        '
        Me.btnSettingTypeAutoSelectUp.Location = New System.Drawing.Point(393, 47)
        Me.btnSettingTypeAutoSelectUp.Name = "btnSettingTypeAutoSelectUp"
        Me.btnSettingTypeAutoSelectUp.Size = New System.Drawing.Size(60, 27)
        Me.btnSettingTypeAutoSelectUp.TabIndex = 2
        Me.btnSettingTypeAutoSelectUp.Text = "上へ"
        Me.btnSettingTypeAutoSelectUp.UseVisualStyleBackColor = True
        '
        'chkSettingTypeSearchRegexp
        '
        Me.chkSettingTypeSearchRegexp.AutoSize = True
        Me.chkSettingTypeSearchRegexp.Location = New System.Drawing.Point(11, 216)
        Me.chkSettingTypeSearchRegexp.Name = "chkSettingTypeSearchRegexp"
        Me.chkSettingTypeSearchRegexp.Size = New System.Drawing.Size(125, 16)
        Me.chkSettingTypeSearchRegexp.TabIndex = 7
        Me.chkSettingTypeSearchRegexp.Text = "正規表現で検索する"
        Me.chkSettingTypeSearchRegexp.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(250, 160)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 12)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "検索文字"
        '
        'cboSettingTypeSearchSettingType
        '
        Me.cboSettingTypeSearchSettingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSettingTypeSearchSettingType.FormattingEnabled = True
        Me.cboSettingTypeSearchSettingType.Location = New System.Drawing.Point(81, 186)
        Me.cboSettingTypeSearchSettingType.Name = "cboSettingTypeSearchSettingType"
        Me.cboSettingTypeSearchSettingType.Size = New System.Drawing.Size(161, 20)
        Me.cboSettingTypeSearchSettingType.TabIndex = 6
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(7, 159)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 12)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "対象"
        '
        'txtSettingTypeSearchString
        '
        Me.txtSettingTypeSearchString.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSettingTypeSearchString.Location = New System.Drawing.Point(333, 157)
        Me.txtSettingTypeSearchString.Name = "txtSettingTypeSearchString"
        Me.txtSettingTypeSearchString.Size = New System.Drawing.Size(120, 19)
        Me.txtSettingTypeSearchString.TabIndex = 5
        '
        'livSettingTypeAutoSelectList
        '
        Me.livSettingTypeAutoSelectList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.livSettingTypeAutoSelectList.Location = New System.Drawing.Point(6, 18)
        Me.livSettingTypeAutoSelectList.Name = "livSettingTypeAutoSelectList"
        Me.livSettingTypeAutoSelectList.Size = New System.Drawing.Size(382, 132)
        Me.livSettingTypeAutoSelectList.TabIndex = 0
        Me.livSettingTypeAutoSelectList.UseCompatibleStateImageBehavior = False
        Me.livSettingTypeAutoSelectList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "設定名"
        Me.ColumnHeader3.Width = 117
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "条件"
        Me.ColumnHeader4.Width = 186
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "正規表現"
        Me.ColumnHeader5.Width = 75
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(7, 190)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 12)
        Me.Label12.TabIndex = 20
        Me.Label12.Text = "選択設定名"
        '
        'btnSettingTypeAutoSelectAdd
        '
        Me.btnSettingTypeAutoSelectAdd.Location = New System.Drawing.Point(393, 208)
        Me.btnSettingTypeAutoSelectAdd.Name = "btnSettingTypeAutoSelectAdd"
        Me.btnSettingTypeAutoSelectAdd.Size = New System.Drawing.Size(60, 27)
        Me.btnSettingTypeAutoSelectAdd.TabIndex = 9
        Me.btnSettingTypeAutoSelectAdd.Text = "追加"
        Me.btnSettingTypeAutoSelectAdd.UseVisualStyleBackColor = True
        '
        'btnSettingTypeAutoSelectDelete
        '
        Me.btnSettingTypeAutoSelectDelete.Location = New System.Drawing.Point(393, 18)
        Me.btnSettingTypeAutoSelectDelete.Name = "btnSettingTypeAutoSelectDelete"
        Me.btnSettingTypeAutoSelectDelete.Size = New System.Drawing.Size(60, 27)
        Me.btnSettingTypeAutoSelectDelete.TabIndex = 1
        Me.btnSettingTypeAutoSelectDelete.Text = "削除"
        Me.btnSettingTypeAutoSelectDelete.UseVisualStyleBackColor = True
        '
        'cboSettingTypeStartup
        '
        Me.cboSettingTypeStartup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSettingTypeStartup.FormattingEnabled = True
        Me.cboSettingTypeStartup.Location = New System.Drawing.Point(139, 78)
        Me.cboSettingTypeStartup.Name = "cboSettingTypeStartup"
        Me.cboSettingTypeStartup.Size = New System.Drawing.Size(194, 20)
        Me.cboSettingTypeStartup.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 81)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(117, 12)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "起動時に選択する設定"
        '
        'btnAddSetting
        '
        Me.btnAddSetting.Location = New System.Drawing.Point(5, 39)
        Me.btnAddSetting.Name = "btnAddSetting"
        Me.btnAddSetting.Size = New System.Drawing.Size(208, 27)
        Me.btnAddSetting.TabIndex = 0
        Me.btnAddSetting.Text = "新しい設定を追加する"
        Me.btnAddSetting.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Gray
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label1.Size = New System.Drawing.Size(467, 18)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "タイプ別設定リスト"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelCss
        '
        Me.PanelCss.Controls.Add(Me.GroupBox11)
        Me.PanelCss.Controls.Add(Me.Label19)
        Me.PanelCss.Location = New System.Drawing.Point(234, 522)
        Me.PanelCss.Name = "PanelCss"
        Me.PanelCss.Size = New System.Drawing.Size(497, 323)
        Me.PanelCss.TabIndex = 8
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.txtCssExclusionEndString)
        Me.GroupBox11.Controls.Add(Me.Label27)
        Me.GroupBox11.Controls.Add(Me.Label28)
        Me.GroupBox11.Controls.Add(Me.txtCssExclusionStartString)
        Me.GroupBox11.Location = New System.Drawing.Point(8, 45)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(457, 52)
        Me.GroupBox11.TabIndex = 14
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "解析除外指定"
        '
        'txtCssExclusionEndString
        '
        Me.txtCssExclusionEndString.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCssExclusionEndString.Location = New System.Drawing.Point(321, 21)
        Me.txtCssExclusionEndString.Name = "txtCssExclusionEndString"
        Me.txtCssExclusionEndString.Size = New System.Drawing.Size(128, 19)
        Me.txtCssExclusionEndString.TabIndex = 3
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(233, 24)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(65, 12)
        Me.Label27.TabIndex = 2
        Me.Label27.Text = "終了文字列"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(10, 24)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(65, 12)
        Me.Label28.TabIndex = 1
        Me.Label28.Text = "開始文字列"
        '
        'txtCssExclusionStartString
        '
        Me.txtCssExclusionStartString.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCssExclusionStartString.Location = New System.Drawing.Point(95, 21)
        Me.txtCssExclusionStartString.Name = "txtCssExclusionStartString"
        Me.txtCssExclusionStartString.Size = New System.Drawing.Size(128, 19)
        Me.txtCssExclusionStartString.TabIndex = 0
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.Gray
        Me.Label19.ForeColor = System.Drawing.Color.White
        Me.Label19.Location = New System.Drawing.Point(3, 9)
        Me.Label19.Name = "Label19"
        Me.Label19.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label19.Size = New System.Drawing.Size(467, 18)
        Me.Label19.TabIndex = 12
        Me.Label19.Text = "CSS設定"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelHome
        '
        Me.PanelHome.Controls.Add(Me.tabCommonSetting)
        Me.PanelHome.Controls.Add(Me.lblCommonSet)
        Me.PanelHome.Location = New System.Drawing.Point(261, 478)
        Me.PanelHome.Name = "PanelHome"
        Me.PanelHome.Size = New System.Drawing.Size(479, 423)
        Me.PanelHome.TabIndex = 0
        '
        'tabCommonSetting
        '
        Me.tabCommonSetting.Controls.Add(Me.TabPage7)
        Me.tabCommonSetting.Controls.Add(Me.TabPage8)
        Me.tabCommonSetting.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabCommonSetting.Location = New System.Drawing.Point(3, 30)
        Me.tabCommonSetting.Name = "tabCommonSetting"
        Me.tabCommonSetting.SelectedIndex = 0
        Me.tabCommonSetting.Size = New System.Drawing.Size(463, 373)
        Me.tabCommonSetting.TabIndex = 14
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.chkHighLevelSetting)
        Me.TabPage7.Controls.Add(Me.chkFirstSaveCheck)
        Me.TabPage7.Controls.Add(Me.GroupBox6)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(455, 347)
        Me.TabPage7.TabIndex = 0
        Me.TabPage7.Text = "設定1"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'chkHighLevelSetting
        '
        Me.chkHighLevelSetting.AutoSize = True
        Me.chkHighLevelSetting.Location = New System.Drawing.Point(6, 11)
        Me.chkHighLevelSetting.Name = "chkHighLevelSetting"
        Me.chkHighLevelSetting.Size = New System.Drawing.Size(168, 16)
        Me.chkHighLevelSetting.TabIndex = 0
        Me.chkHighLevelSetting.Text = "上級者向けの設定を表示する"
        Me.chkHighLevelSetting.UseVisualStyleBackColor = True
        '
        'chkFirstSaveCheck
        '
        Me.chkFirstSaveCheck.AutoSize = True
        Me.chkFirstSaveCheck.Location = New System.Drawing.Point(5, 123)
        Me.chkFirstSaveCheck.Name = "chkFirstSaveCheck"
        Me.chkFirstSaveCheck.Size = New System.Drawing.Size(183, 16)
        Me.chkFirstSaveCheck.TabIndex = 13
        Me.chkFirstSaveCheck.Text = "初めて上書きする場合に確認する"
        Me.chkFirstSaveCheck.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.chkBackupHistory)
        Me.GroupBox6.Controls.Add(Me.Label47)
        Me.GroupBox6.Controls.Add(Me.txtBackupFolder)
        Me.GroupBox6.Controls.Add(Me.chkBackup)
        Me.GroupBox6.Location = New System.Drawing.Point(6, 35)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(443, 79)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        '
        'chkBackupHistory
        '
        Me.chkBackupHistory.AutoSize = True
        Me.chkBackupHistory.Location = New System.Drawing.Point(94, 48)
        Me.chkBackupHistory.Name = "chkBackupHistory"
        Me.chkBackupHistory.Size = New System.Drawing.Size(287, 16)
        Me.chkBackupHistory.TabIndex = 2
        Me.chkBackupHistory.Text = "同名のファイルがある場合は連番を付加する(履歴保存)"
        Me.chkBackupHistory.UseVisualStyleBackColor = True
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(6, 25)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(64, 12)
        Me.Label47.TabIndex = 2
        Me.Label47.Text = "保存フォルダ"
        '
        'txtBackupFolder
        '
        Me.txtBackupFolder.Location = New System.Drawing.Point(94, 22)
        Me.txtBackupFolder.Name = "txtBackupFolder"
        Me.txtBackupFolder.Size = New System.Drawing.Size(339, 19)
        Me.txtBackupFolder.TabIndex = 1
        '
        'chkBackup
        '
        Me.chkBackup.AutoSize = True
        Me.chkBackup.BackColor = System.Drawing.SystemColors.Window
        Me.chkBackup.Location = New System.Drawing.Point(14, 0)
        Me.chkBackup.Name = "chkBackup"
        Me.chkBackup.Size = New System.Drawing.Size(171, 16)
        Me.chkBackup.TabIndex = 0
        Me.chkBackup.Text = "保存時にバックアップを作成する"
        Me.chkBackup.UseVisualStyleBackColor = False
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.GroupBox7)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(455, 347)
        Me.TabPage8.TabIndex = 1
        Me.TabPage8.Text = "設定2"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label14)
        Me.GroupBox7.Controls.Add(Me.Label51)
        Me.GroupBox7.Controls.Add(Me.Label50)
        Me.GroupBox7.Controls.Add(Me.lblFontTarget)
        Me.GroupBox7.Controls.Add(Me.Label48)
        Me.GroupBox7.Controls.Add(Me.cboFontSize)
        Me.GroupBox7.Controls.Add(Me.lstFontName)
        Me.GroupBox7.Controls.Add(Me.livFont)
        Me.GroupBox7.Location = New System.Drawing.Point(6, 11)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(443, 330)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "フォント"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(274, 240)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(155, 60)
        Me.Label14.TabIndex = 8
        Me.Label14.Text = "フォントの設定はアプリケーションの再起動後に反映されます。"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(274, 189)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(34, 12)
        Me.Label51.TabIndex = 7
        Me.Label51.Text = "サイズ"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(11, 189)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(38, 12)
        Me.Label50.TabIndex = 6
        Me.Label50.Text = "フォント"
        '
        'lblFontTarget
        '
        Me.lblFontTarget.AutoSize = True
        Me.lblFontTarget.Location = New System.Drawing.Point(90, 163)
        Me.lblFontTarget.Name = "lblFontTarget"
        Me.lblFontTarget.Size = New System.Drawing.Size(33, 12)
        Me.lblFontTarget.TabIndex = 5
        Me.lblFontTarget.Text = "XXXX"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(11, 163)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(29, 12)
        Me.Label48.TabIndex = 4
        Me.Label48.Text = "対象"
        '
        'cboFontSize
        '
        Me.cboFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontSize.FormattingEnabled = True
        Me.cboFontSize.Location = New System.Drawing.Point(326, 186)
        Me.cboFontSize.Name = "cboFontSize"
        Me.cboFontSize.Size = New System.Drawing.Size(70, 20)
        Me.cboFontSize.TabIndex = 3
        '
        'lstFontName
        '
        Me.lstFontName.FormattingEnabled = True
        Me.lstFontName.ItemHeight = 12
        Me.lstFontName.Location = New System.Drawing.Point(88, 186)
        Me.lstFontName.Name = "lstFontName"
        Me.lstFontName.Size = New System.Drawing.Size(171, 136)
        Me.lstFontName.TabIndex = 2
        '
        'livFont
        '
        Me.livFont.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader28})
        Me.livFont.FullRowSelect = True
        Me.livFont.Location = New System.Drawing.Point(6, 18)
        Me.livFont.Name = "livFont"
        Me.livFont.Size = New System.Drawing.Size(433, 135)
        Me.livFont.TabIndex = 1
        Me.livFont.UseCompatibleStateImageBehavior = False
        Me.livFont.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "対象"
        Me.ColumnHeader7.Width = 150
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "フォント"
        Me.ColumnHeader8.Width = 120
        '
        'ColumnHeader28
        '
        Me.ColumnHeader28.Text = "サイズ"
        Me.ColumnHeader28.Width = 50
        '
        'lblCommonSet
        '
        Me.lblCommonSet.BackColor = System.Drawing.Color.Gray
        Me.lblCommonSet.ForeColor = System.Drawing.Color.White
        Me.lblCommonSet.Location = New System.Drawing.Point(3, 9)
        Me.lblCommonSet.Name = "lblCommonSet"
        Me.lblCommonSet.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.lblCommonSet.Size = New System.Drawing.Size(480, 18)
        Me.lblCommonSet.TabIndex = 12
        Me.lblCommonSet.Text = "共通設定"
        Me.lblCommonSet.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelCssTreeSetting
        '
        Me.PanelCssTreeSetting.Controls.Add(Me.txtCssTreeDispLength)
        Me.PanelCssTreeSetting.Controls.Add(Me.Label53)
        Me.PanelCssTreeSetting.Controls.Add(Me.chkCssTreeInsertFocus)
        Me.PanelCssTreeSetting.Controls.Add(Me.Label49)
        Me.PanelCssTreeSetting.Location = New System.Drawing.Point(285, 322)
        Me.PanelCssTreeSetting.Name = "PanelCssTreeSetting"
        Me.PanelCssTreeSetting.Size = New System.Drawing.Size(495, 206)
        Me.PanelCssTreeSetting.TabIndex = 12
        '
        'txtCssTreeDispLength
        '
        Me.txtCssTreeDispLength.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCssTreeDispLength.Location = New System.Drawing.Point(86, 64)
        Me.txtCssTreeDispLength.MaxLength = 3
        Me.txtCssTreeDispLength.Name = "txtCssTreeDispLength"
        Me.txtCssTreeDispLength.Size = New System.Drawing.Size(30, 19)
        Me.txtCssTreeDispLength.TabIndex = 25
        Me.txtCssTreeDispLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(12, 67)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(65, 12)
        Me.Label53.TabIndex = 25
        Me.Label53.Text = "表示文字数"
        '
        'chkCssTreeInsertFocus
        '
        Me.chkCssTreeInsertFocus.AutoSize = True
        Me.chkCssTreeInsertFocus.Location = New System.Drawing.Point(12, 39)
        Me.chkCssTreeInsertFocus.Name = "chkCssTreeInsertFocus"
        Me.chkCssTreeInsertFocus.Size = New System.Drawing.Size(260, 16)
        Me.chkCssTreeInsertFocus.TabIndex = 24
        Me.chkCssTreeInsertFocus.Text = "ノードの挿入時に入力エリアにフォーカスを移動する"
        Me.chkCssTreeInsertFocus.UseVisualStyleBackColor = True
        '
        'Label49
        '
        Me.Label49.BackColor = System.Drawing.Color.Gray
        Me.Label49.ForeColor = System.Drawing.Color.White
        Me.Label49.Location = New System.Drawing.Point(3, 9)
        Me.Label49.Name = "Label49"
        Me.Label49.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label49.Size = New System.Drawing.Size(467, 18)
        Me.Label49.TabIndex = 12
        Me.Label49.Text = "CSSツリー設定"
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnOk)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 827)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1054, 36)
        Me.Panel1.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(881, 6)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(82, 27)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "保存"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(969, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(82, 27)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FormSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1054, 863)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "FormSetting"
        Me.Text = "MarkupTree 設定"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.PanelCssSettingType.ResumeLayout(False)
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.PanelCssWriteSetting.ResumeLayout(False)
        Me.PanelCssWriteSetting.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.PanelMarkup.ResumeLayout(False)
        Me.PanelWriteSetting.ResumeLayout(False)
        Me.tabWriteSetting.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage9.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.grpReadReplace.ResumeLayout(False)
        Me.grpReadReplace.PerformLayout()
        Me.grpReadRepCondition.ResumeLayout(False)
        Me.grpReadRepCondition.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.grpWriteReplace.ResumeLayout(False)
        Me.grpWriteReplace.PerformLayout()
        Me.grpWriteRepCondition.ResumeLayout(False)
        Me.grpWriteRepCondition.PerformLayout()
        Me.PanelTreeSetting.ResumeLayout(False)
        Me.PanelTreeSetting.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.PanelSettingType.ResumeLayout(False)
        Me.tabSettingType.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        Me.PanelWord.ResumeLayout(False)
        Me.PanelWord.PerformLayout()
        Me.PanelCssWord.ResumeLayout(False)
        Me.PanelCssWord.PerformLayout()
        Me.PanelSettingTypeList.ResumeLayout(False)
        Me.PanelSettingTypeList.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.PanelCss.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.PanelHome.ResumeLayout(False)
        Me.tabCommonSetting.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.TabPage8.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.PanelCssTreeSetting.ResumeLayout(False)
        Me.PanelCssTreeSetting.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
