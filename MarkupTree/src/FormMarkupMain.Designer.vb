Imports MarkupTreeLib.BelvoRo.VB
Partial Class FormMarkupMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMarkupMain))
        Me.PanelBase = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeView1 = New CustomTreeViewClass()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.PanelConditionalSection = New System.Windows.Forms.Panel()
        Me.txtConditionalSection = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.PanelComment = New System.Windows.Forms.Panel()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelGeneric = New System.Windows.Forms.Panel()
        Me.grdMarkupProperty = New CustomDataGridView()
        Me.PanelTag = New System.Windows.Forms.Panel()
        Me.txtTag = New System.Windows.Forms.TextBox()
        Me.chkEmptyElement = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelCss = New System.Windows.Forms.Panel()
        Me.grdCssProperty = New CustomDataGridView()
        Me.PanelSelector = New System.Windows.Forms.Panel()
        Me.txtSelector = New System.Windows.Forms.TextBox()
        Me.chkChildSelector = New System.Windows.Forms.CheckBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PanelText = New System.Windows.Forms.Panel()
        Me.txtText = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PanelQuestion = New System.Windows.Forms.Panel()
        Me.txtQuestion = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.PanelScript = New System.Windows.Forms.Panel()
        Me.txtScript = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PanelStyle = New System.Windows.Forms.Panel()
        Me.txtStyle = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PanelExclamation = New System.Windows.Forms.Panel()
        Me.txtExclamation = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PanelInnerScript = New System.Windows.Forms.Panel()
        Me.txtInnerScript = New System.Windows.Forms.TextBox()
        Me.lblInnerScript = New System.Windows.Forms.Label()
        Me.PanelAtRule = New System.Windows.Forms.Panel()
        Me.txtAtRule = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PanelExclusion = New System.Windows.Forms.Panel()
        Me.txtExclusion = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PanelTagPath = New System.Windows.Forms.Panel()
        Me.linkTagPath = New System.Windows.Forms.LinkLabel()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        Me.lblNodeCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblEncoding = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblNewLine = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSourceType = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripWriteSetting = New System.Windows.Forms.ToolStripComboBox()
        Me.MenuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveAsSJIS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveAsUTF8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOpenConfigFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAllFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAllFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUndo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCutOnlyChecked = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyOnlyChecked = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAllCheck = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAllUnCheck = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCheckCondition = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAttributeEditor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuReload = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolLibrary = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVTagBatchReplace = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolSetting = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenBrowser = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpIndex = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageListOfDrag = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PanelBase.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.PanelConditionalSection.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelComment.SuspendLayout()
        Me.PanelGeneric.SuspendLayout()
        CType(Me.grdMarkupProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTag.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PanelCss.SuspendLayout()
        CType(Me.grdCssProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelSelector.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.PanelText.SuspendLayout()
        Me.PanelQuestion.SuspendLayout()
        Me.PanelScript.SuspendLayout()
        Me.PanelStyle.SuspendLayout()
        Me.PanelExclamation.SuspendLayout()
        Me.PanelInnerScript.SuspendLayout()
        Me.PanelAtRule.SuspendLayout()
        Me.PanelExclusion.SuspendLayout()
        Me.PanelTagPath.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelBase
        '
        Me.PanelBase.Controls.Add(Me.SplitContainer1)
        Me.PanelBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBase.Location = New System.Drawing.Point(0, 51)
        Me.PanelBase.Name = "PanelBase"
        Me.PanelBase.Size = New System.Drawing.Size(1011, 595)
        Me.PanelBase.TabIndex = 2
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1011, 595)
        Me.SplitContainer1.SplitterDistance = 284
        Me.SplitContainer1.TabIndex = 0
        Me.SplitContainer1.TabStop = False
        '
        'TreeView1
        '
        Me.TreeView1.AllowDrop = True
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.ItemHeight = 18
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(284, 595)
        Me.TreeView1.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.PanelConditionalSection)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PanelTop)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PanelComment)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PanelGeneric)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PanelCss)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PanelText)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PanelQuestion)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PanelScript)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PanelStyle)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PanelExclamation)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PanelInnerScript)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PanelAtRule)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PanelExclusion)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.PanelTagPath)
        Me.SplitContainer2.Size = New System.Drawing.Size(723, 595)
        Me.SplitContainer2.SplitterDistance = 511
        Me.SplitContainer2.TabIndex = 51
        '
        'PanelConditionalSection
        '
        Me.PanelConditionalSection.Controls.Add(Me.txtConditionalSection)
        Me.PanelConditionalSection.Controls.Add(Me.Label11)
        Me.PanelConditionalSection.Location = New System.Drawing.Point(576, 21)
        Me.PanelConditionalSection.Name = "PanelConditionalSection"
        Me.PanelConditionalSection.Size = New System.Drawing.Size(106, 96)
        Me.PanelConditionalSection.TabIndex = 16
        Me.PanelConditionalSection.Visible = False
        '
        'txtConditionalSection
        '
        Me.txtConditionalSection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtConditionalSection.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtConditionalSection.Location = New System.Drawing.Point(0, 22)
        Me.txtConditionalSection.MaxLength = 0
        Me.txtConditionalSection.Multiline = True
        Me.txtConditionalSection.Name = "txtConditionalSection"
        Me.txtConditionalSection.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtConditionalSection.Size = New System.Drawing.Size(106, 74)
        Me.txtConditionalSection.TabIndex = 0
        Me.txtConditionalSection.WordWrap = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label11.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(0, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.Label11.Size = New System.Drawing.Size(92, 22)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "条件セクション"
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.TableLayoutPanel1)
        Me.PanelTop.Location = New System.Drawing.Point(344, 250)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(217, 124)
        Me.PanelTop.TabIndex = 4
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 98.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 62.23404!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label12, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPath, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(5)
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(217, 100)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(8, 5)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(87, 20)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "ファイルパス"
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPath.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPath.Location = New System.Drawing.Point(106, 5)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(103, 90)
        Me.lblPath.TabIndex = 1
        Me.lblPath.Text = "lblPath"
        '
        'PanelComment
        '
        Me.PanelComment.Controls.Add(Me.txtComment)
        Me.PanelComment.Controls.Add(Me.Label2)
        Me.PanelComment.Location = New System.Drawing.Point(78, 18)
        Me.PanelComment.Name = "PanelComment"
        Me.PanelComment.Size = New System.Drawing.Size(106, 96)
        Me.PanelComment.TabIndex = 5
        Me.PanelComment.Visible = False
        '
        'txtComment
        '
        Me.txtComment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtComment.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtComment.Location = New System.Drawing.Point(0, 22)
        Me.txtComment.MaxLength = 0
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtComment.Size = New System.Drawing.Size(106, 74)
        Me.txtComment.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.Label2.Size = New System.Drawing.Size(56, 22)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "コメント"
        '
        'PanelGeneric
        '
        Me.PanelGeneric.Controls.Add(Me.grdMarkupProperty)
        Me.PanelGeneric.Controls.Add(Me.PanelTag)
        Me.PanelGeneric.Location = New System.Drawing.Point(139, 250)
        Me.PanelGeneric.Name = "PanelGeneric"
        Me.PanelGeneric.Size = New System.Drawing.Size(189, 125)
        Me.PanelGeneric.TabIndex = 3
        Me.PanelGeneric.Visible = False
        '
        'grdMarkupProperty
        '
        Me.grdMarkupProperty.AllowDrop = True
        Me.grdMarkupProperty.AllowUserToResizeColumns = False
        Me.grdMarkupProperty.BackgroundColor = System.Drawing.Color.LightGray
        Me.grdMarkupProperty.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.grdMarkupProperty.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdMarkupProperty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdMarkupProperty.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.grdMarkupProperty.Location = New System.Drawing.Point(0, 33)
        Me.grdMarkupProperty.Name = "grdMarkupProperty"
        Me.grdMarkupProperty.RowTemplate.Height = 21
        Me.grdMarkupProperty.Size = New System.Drawing.Size(189, 92)
        Me.grdMarkupProperty.TabIndex = 1
        '
        'PanelTag
        '
        Me.PanelTag.Controls.Add(Me.txtTag)
        Me.PanelTag.Controls.Add(Me.chkEmptyElement)
        Me.PanelTag.Controls.Add(Me.Panel2)
        Me.PanelTag.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTag.Location = New System.Drawing.Point(0, 0)
        Me.PanelTag.Name = "PanelTag"
        Me.PanelTag.Padding = New System.Windows.Forms.Padding(3)
        Me.PanelTag.Size = New System.Drawing.Size(189, 33)
        Me.PanelTag.TabIndex = 0
        '
        'txtTag
        '
        Me.txtTag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtTag.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTag.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtTag.Location = New System.Drawing.Point(45, 3)
        Me.txtTag.Name = "txtTag"
        Me.txtTag.Size = New System.Drawing.Size(71, 25)
        Me.txtTag.TabIndex = 0
        '
        'chkEmptyElement
        '
        Me.chkEmptyElement.AutoSize = True
        Me.chkEmptyElement.Dock = System.Windows.Forms.DockStyle.Right
        Me.chkEmptyElement.Location = New System.Drawing.Point(116, 3)
        Me.chkEmptyElement.Name = "chkEmptyElement"
        Me.chkEmptyElement.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.chkEmptyElement.Size = New System.Drawing.Size(70, 27)
        Me.chkEmptyElement.TabIndex = 3
        Me.chkEmptyElement.Text = "空要素"
        Me.chkEmptyElement.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(42, 27)
        Me.Panel2.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Tag"
        '
        'PanelCss
        '
        Me.PanelCss.Controls.Add(Me.grdCssProperty)
        Me.PanelCss.Controls.Add(Me.PanelSelector)
        Me.PanelCss.Location = New System.Drawing.Point(8, 378)
        Me.PanelCss.Name = "PanelCss"
        Me.PanelCss.Size = New System.Drawing.Size(212, 108)
        Me.PanelCss.TabIndex = 11
        Me.PanelCss.Visible = False
        '
        'grdCssProperty
        '
        Me.grdCssProperty.AllowDrop = True
        Me.grdCssProperty.AllowUserToResizeColumns = False
        Me.grdCssProperty.BackgroundColor = System.Drawing.Color.LightGray
        Me.grdCssProperty.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.grdCssProperty.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCssProperty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdCssProperty.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.grdCssProperty.Location = New System.Drawing.Point(0, 33)
        Me.grdCssProperty.Name = "grdCssProperty"
        Me.grdCssProperty.RowTemplate.Height = 21
        Me.grdCssProperty.Size = New System.Drawing.Size(212, 75)
        Me.grdCssProperty.TabIndex = 1
        '
        'PanelSelector
        '
        Me.PanelSelector.Controls.Add(Me.txtSelector)
        Me.PanelSelector.Controls.Add(Me.chkChildSelector)
        Me.PanelSelector.Controls.Add(Me.Panel5)
        Me.PanelSelector.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSelector.Location = New System.Drawing.Point(0, 0)
        Me.PanelSelector.Name = "PanelSelector"
        Me.PanelSelector.Padding = New System.Windows.Forms.Padding(3)
        Me.PanelSelector.Size = New System.Drawing.Size(212, 33)
        Me.PanelSelector.TabIndex = 0
        '
        'txtSelector
        '
        Me.txtSelector.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSelector.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSelector.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtSelector.Location = New System.Drawing.Point(62, 3)
        Me.txtSelector.Name = "txtSelector"
        Me.txtSelector.Size = New System.Drawing.Size(66, 25)
        Me.txtSelector.TabIndex = 0
        '
        'chkChildSelector
        '
        Me.chkChildSelector.AutoSize = True
        Me.chkChildSelector.Dock = System.Windows.Forms.DockStyle.Right
        Me.chkChildSelector.Location = New System.Drawing.Point(128, 3)
        Me.chkChildSelector.Name = "chkChildSelector"
        Me.chkChildSelector.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.chkChildSelector.Size = New System.Drawing.Size(81, 27)
        Me.chkChildSelector.TabIndex = 3
        Me.chkChildSelector.Text = "子セレクタ"
        Me.chkChildSelector.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel5.Location = New System.Drawing.Point(3, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(59, 27)
        Me.Panel5.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(3, 3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 18)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "セレクタ"
        '
        'PanelText
        '
        Me.PanelText.Controls.Add(Me.txtText)
        Me.PanelText.Controls.Add(Me.Label3)
        Me.PanelText.Location = New System.Drawing.Point(208, 18)
        Me.PanelText.Name = "PanelText"
        Me.PanelText.Size = New System.Drawing.Size(102, 96)
        Me.PanelText.TabIndex = 6
        Me.PanelText.Visible = False
        '
        'txtText
        '
        Me.txtText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtText.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtText.Location = New System.Drawing.Point(0, 22)
        Me.txtText.MaxLength = 0
        Me.txtText.Multiline = True
        Me.txtText.Name = "txtText"
        Me.txtText.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtText.Size = New System.Drawing.Size(102, 74)
        Me.txtText.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.Label3.Size = New System.Drawing.Size(56, 22)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "テキスト"
        '
        'PanelQuestion
        '
        Me.PanelQuestion.Controls.Add(Me.txtQuestion)
        Me.PanelQuestion.Controls.Add(Me.Label10)
        Me.PanelQuestion.Location = New System.Drawing.Point(455, 136)
        Me.PanelQuestion.Name = "PanelQuestion"
        Me.PanelQuestion.Size = New System.Drawing.Size(106, 96)
        Me.PanelQuestion.TabIndex = 15
        Me.PanelQuestion.Visible = False
        '
        'txtQuestion
        '
        Me.txtQuestion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtQuestion.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtQuestion.Location = New System.Drawing.Point(0, 22)
        Me.txtQuestion.MaxLength = 0
        Me.txtQuestion.Multiline = True
        Me.txtQuestion.Name = "txtQuestion"
        Me.txtQuestion.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtQuestion.Size = New System.Drawing.Size(106, 74)
        Me.txtQuestion.TabIndex = 0
        Me.txtQuestion.WordWrap = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label10.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(0, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.Label10.Size = New System.Drawing.Size(38, 22)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "?宣言"
        '
        'PanelScript
        '
        Me.PanelScript.Controls.Add(Me.txtScript)
        Me.PanelScript.Controls.Add(Me.Label4)
        Me.PanelScript.Location = New System.Drawing.Point(330, 18)
        Me.PanelScript.Name = "PanelScript"
        Me.PanelScript.Size = New System.Drawing.Size(102, 96)
        Me.PanelScript.TabIndex = 7
        Me.PanelScript.Visible = False
        '
        'txtScript
        '
        Me.txtScript.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtScript.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtScript.Location = New System.Drawing.Point(0, 22)
        Me.txtScript.MaxLength = 0
        Me.txtScript.Multiline = True
        Me.txtScript.Name = "txtScript"
        Me.txtScript.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtScript.Size = New System.Drawing.Size(102, 74)
        Me.txtScript.TabIndex = 0
        Me.txtScript.WordWrap = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.Label4.Size = New System.Drawing.Size(68, 22)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "スクリプト"
        '
        'PanelStyle
        '
        Me.PanelStyle.Controls.Add(Me.txtStyle)
        Me.PanelStyle.Controls.Add(Me.Label5)
        Me.PanelStyle.Location = New System.Drawing.Point(190, 134)
        Me.PanelStyle.Name = "PanelStyle"
        Me.PanelStyle.Size = New System.Drawing.Size(106, 98)
        Me.PanelStyle.TabIndex = 8
        Me.PanelStyle.Visible = False
        '
        'txtStyle
        '
        Me.txtStyle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtStyle.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtStyle.Location = New System.Drawing.Point(0, 22)
        Me.txtStyle.MaxLength = 0
        Me.txtStyle.Multiline = True
        Me.txtStyle.Name = "txtStyle"
        Me.txtStyle.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtStyle.Size = New System.Drawing.Size(106, 76)
        Me.txtStyle.TabIndex = 0
        Me.txtStyle.WordWrap = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.Label5.Size = New System.Drawing.Size(56, 22)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "スタイル"
        '
        'PanelExclamation
        '
        Me.PanelExclamation.Controls.Add(Me.txtExclamation)
        Me.PanelExclamation.Controls.Add(Me.Label9)
        Me.PanelExclamation.Location = New System.Drawing.Point(576, 136)
        Me.PanelExclamation.Name = "PanelExclamation"
        Me.PanelExclamation.Size = New System.Drawing.Size(106, 96)
        Me.PanelExclamation.TabIndex = 14
        Me.PanelExclamation.Visible = False
        '
        'txtExclamation
        '
        Me.txtExclamation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtExclamation.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtExclamation.Location = New System.Drawing.Point(0, 22)
        Me.txtExclamation.MaxLength = 0
        Me.txtExclamation.Multiline = True
        Me.txtExclamation.Name = "txtExclamation"
        Me.txtExclamation.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtExclamation.Size = New System.Drawing.Size(106, 74)
        Me.txtExclamation.TabIndex = 0
        Me.txtExclamation.WordWrap = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label9.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.Label9.Size = New System.Drawing.Size(37, 22)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "!宣言"
        '
        'PanelInnerScript
        '
        Me.PanelInnerScript.Controls.Add(Me.txtInnerScript)
        Me.PanelInnerScript.Controls.Add(Me.lblInnerScript)
        Me.PanelInnerScript.Location = New System.Drawing.Point(457, 18)
        Me.PanelInnerScript.Name = "PanelInnerScript"
        Me.PanelInnerScript.Size = New System.Drawing.Size(104, 99)
        Me.PanelInnerScript.TabIndex = 10
        Me.PanelInnerScript.Visible = False
        '
        'txtInnerScript
        '
        Me.txtInnerScript.BackColor = System.Drawing.SystemColors.Window
        Me.txtInnerScript.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtInnerScript.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtInnerScript.Location = New System.Drawing.Point(0, 22)
        Me.txtInnerScript.MaxLength = 0
        Me.txtInnerScript.Multiline = True
        Me.txtInnerScript.Name = "txtInnerScript"
        Me.txtInnerScript.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtInnerScript.Size = New System.Drawing.Size(104, 77)
        Me.txtInnerScript.TabIndex = 0
        Me.txtInnerScript.WordWrap = False
        '
        'lblInnerScript
        '
        Me.lblInnerScript.AutoSize = True
        Me.lblInnerScript.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblInnerScript.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblInnerScript.Location = New System.Drawing.Point(0, 0)
        Me.lblInnerScript.Name = "lblInnerScript"
        Me.lblInnerScript.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.lblInnerScript.Size = New System.Drawing.Size(31, 22)
        Me.lblInnerScript.TabIndex = 1
        Me.lblInnerScript.Text = "ASP"
        '
        'PanelAtRule
        '
        Me.PanelAtRule.Controls.Add(Me.txtAtRule)
        Me.PanelAtRule.Controls.Add(Me.Label8)
        Me.PanelAtRule.Location = New System.Drawing.Point(48, 134)
        Me.PanelAtRule.Name = "PanelAtRule"
        Me.PanelAtRule.Size = New System.Drawing.Size(117, 98)
        Me.PanelAtRule.TabIndex = 13
        Me.PanelAtRule.Visible = False
        '
        'txtAtRule
        '
        Me.txtAtRule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAtRule.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAtRule.Location = New System.Drawing.Point(0, 22)
        Me.txtAtRule.MaxLength = 0
        Me.txtAtRule.Multiline = True
        Me.txtAtRule.Name = "txtAtRule"
        Me.txtAtRule.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtAtRule.Size = New System.Drawing.Size(117, 76)
        Me.txtAtRule.TabIndex = 0
        Me.txtAtRule.WordWrap = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label8.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.Label8.Size = New System.Drawing.Size(42, 22)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "@rule"
        '
        'PanelExclusion
        '
        Me.PanelExclusion.Controls.Add(Me.txtExclusion)
        Me.PanelExclusion.Controls.Add(Me.Label7)
        Me.PanelExclusion.Location = New System.Drawing.Point(314, 134)
        Me.PanelExclusion.Name = "PanelExclusion"
        Me.PanelExclusion.Size = New System.Drawing.Size(118, 98)
        Me.PanelExclusion.TabIndex = 12
        Me.PanelExclusion.Visible = False
        '
        'txtExclusion
        '
        Me.txtExclusion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtExclusion.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtExclusion.Location = New System.Drawing.Point(0, 22)
        Me.txtExclusion.MaxLength = 0
        Me.txtExclusion.Multiline = True
        Me.txtExclusion.Name = "txtExclusion"
        Me.txtExclusion.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtExclusion.Size = New System.Drawing.Size(118, 76)
        Me.txtExclusion.TabIndex = 0
        Me.txtExclusion.WordWrap = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label7.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.Label7.Size = New System.Drawing.Size(92, 22)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "解析除外文字列"
        '
        'PanelTagPath
        '
        Me.PanelTagPath.Controls.Add(Me.linkTagPath)
        Me.PanelTagPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTagPath.Location = New System.Drawing.Point(0, 0)
        Me.PanelTagPath.Name = "PanelTagPath"
        Me.PanelTagPath.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelTagPath.Size = New System.Drawing.Size(723, 80)
        Me.PanelTagPath.TabIndex = 50
        '
        'linkTagPath
        '
        Me.linkTagPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.linkTagPath.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.linkTagPath.Location = New System.Drawing.Point(5, 5)
        Me.linkTagPath.Name = "linkTagPath"
        Me.linkTagPath.Size = New System.Drawing.Size(713, 70)
        Me.linkTagPath.TabIndex = 0
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(210, 115)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(94, 20)
        Me.ComboBox1.TabIndex = 19
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(149, 120)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(53, 12)
        Me.Label16.TabIndex = 18
        Me.Label16.Text = "出力単位"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(210, 91)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(42, 19)
        Me.TextBox1.TabIndex = 17
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(149, 94)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(53, 12)
        Me.Label17.TabIndex = 16
        Me.Label17.Text = "最大行数"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(12, 116)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(91, 16)
        Me.RadioButton1.TabIndex = 15
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "追加書き込み"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(11, 94)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(116, 16)
        Me.RadioButton2.TabIndex = 14
        Me.RadioButton2.Text = "サイクリック書き込み"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(398, 60)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(62, 25)
        Me.Button1.TabIndex = 13
        Me.Button1.Text = "参照"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(8, 63)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(385, 19)
        Me.TextBox2.TabIndex = 12
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(7, 48)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(96, 12)
        Me.Label18.TabIndex = 11
        Me.Label18.Text = "エラーログファイル名"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(398, 21)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(62, 25)
        Me.Button2.TabIndex = 10
        Me.Button2.Text = "参照"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'TextBox3
        '
        Me.TextBox3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox3.Location = New System.Drawing.Point(8, 24)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(385, 19)
        Me.TextBox3.TabIndex = 9
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(7, 9)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(93, 12)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "実行ログファイル名"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel1, Me.ToolStripSplitButton1, Me.lblNodeCount, Me.lblEncoding, Me.lblNewLine, Me.ToolStripProgressBar1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 646)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1011, 27)
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusLabel1
        '
        Me.StatusLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.StatusLabel1.DoubleClickEnabled = True
        Me.StatusLabel1.Name = "StatusLabel1"
        Me.StatusLabel1.Size = New System.Drawing.Size(795, 22)
        Me.StatusLabel1.Spring = True
        Me.StatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButton1.Image = CType(resources.GetObject("ToolStripSplitButton1.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.Size = New System.Drawing.Size(16, 25)
        Me.ToolStripSplitButton1.Visible = False
        '
        'lblNodeCount
        '
        Me.lblNodeCount.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.lblNodeCount.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.lblNodeCount.Name = "lblNodeCount"
        Me.lblNodeCount.Size = New System.Drawing.Size(41, 22)
        Me.lblNodeCount.Text = "0ノード"
        '
        'lblEncoding
        '
        Me.lblEncoding.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.lblEncoding.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.lblEncoding.Name = "lblEncoding"
        Me.lblEncoding.Size = New System.Drawing.Size(29, 22)
        Me.lblEncoding.Text = "      "
        '
        'lblNewLine
        '
        Me.lblNewLine.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.lblNewLine.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.lblNewLine.Name = "lblNewLine"
        Me.lblNewLine.Size = New System.Drawing.Size(29, 22)
        Me.lblNewLine.Text = "      "
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 21)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel2, Me.ToolStripSourceType, Me.ToolStripLabel1, Me.ToolStripWriteSetting})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1011, 27)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Margin = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(60, 23)
        Me.ToolStripLabel2.Text = "ソースタイプ"
        '
        'ToolStripSourceType
        '
        Me.ToolStripSourceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripSourceType.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.ToolStripSourceType.Name = "ToolStripSourceType"
        Me.ToolStripSourceType.Size = New System.Drawing.Size(121, 23)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Margin = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(70, 23)
        Me.ToolStripLabel1.Text = "タイプ別設定"
        '
        'ToolStripWriteSetting
        '
        Me.ToolStripWriteSetting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripWriteSetting.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.ToolStripWriteSetting.Name = "ToolStripWriteSetting"
        Me.ToolStripWriteSetting.Size = New System.Drawing.Size(121, 23)
        '
        'MenuFile
        '
        Me.MenuFile.Name = "MenuFile"
        Me.MenuFile.Size = New System.Drawing.Size(66, 20)
        Me.MenuFile.Text = "ファイル(&F)"
        '
        'MnuExit
        '
        Me.MnuExit.Name = "MnuExit"
        Me.MnuExit.Size = New System.Drawing.Size(152, 22)
        Me.MnuExit.Text = "終了(&X)"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuTool, Me.mnuHelp})
        Me.MenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1011, 24)
        Me.MenuStrip1.TabIndex = 6
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNew, Me.mnuFileOpen, Me.mnuFileSave, Me.mnuFileSaveAs, Me.ToolStripSeparator1, Me.mnuOpenConfigFolder, Me.mnuFileExit, Me.ToolStripSeparator6, Me.mnuAllFileSave, Me.mnuAllFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(67, 20)
        Me.mnuFile.Text = "ファイル(&F)"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Name = "mnuFileNew"
        Me.mnuFileNew.Size = New System.Drawing.Size(222, 22)
        Me.mnuFileNew.Text = "新規作成(&N)"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.ShortcutKeyDisplayString = "Ctrl+O"
        Me.mnuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuFileOpen.Size = New System.Drawing.Size(222, 22)
        Me.mnuFileOpen.Text = "開く(&O)..."
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Name = "mnuFileSave"
        Me.mnuFileSave.ShortcutKeyDisplayString = "Ctrl+S"
        Me.mnuFileSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuFileSave.Size = New System.Drawing.Size(222, 22)
        Me.mnuFileSave.Text = "上書き保存(&S)"
        '
        'mnuFileSaveAs
        '
        Me.mnuFileSaveAs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileSaveAsSJIS, Me.mnuFileSaveAsUTF8})
        Me.mnuFileSaveAs.Name = "mnuFileSaveAs"
        Me.mnuFileSaveAs.Size = New System.Drawing.Size(222, 22)
        Me.mnuFileSaveAs.Text = "名前を付けて保存(&A)"
        '
        'mnuFileSaveAsSJIS
        '
        Me.mnuFileSaveAsSJIS.Name = "mnuFileSaveAsSJIS"
        Me.mnuFileSaveAsSJIS.Size = New System.Drawing.Size(157, 22)
        Me.mnuFileSaveAsSJIS.Text = "SJISで保存(&S)..."
        '
        'mnuFileSaveAsUTF8
        '
        Me.mnuFileSaveAsUTF8.Name = "mnuFileSaveAsUTF8"
        Me.mnuFileSaveAsUTF8.Size = New System.Drawing.Size(157, 22)
        Me.mnuFileSaveAsUTF8.Text = "UTF8で保存(&8)..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(219, 6)
        '
        'mnuOpenConfigFolder
        '
        Me.mnuOpenConfigFolder.Name = "mnuOpenConfigFolder"
        Me.mnuOpenConfigFolder.Size = New System.Drawing.Size(222, 22)
        Me.mnuOpenConfigFolder.Text = "設定ファイルのフォルダを開く(&O)"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(222, 22)
        Me.mnuFileExit.Text = "終了(&X)"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(219, 6)
        '
        'mnuAllFileSave
        '
        Me.mnuAllFileSave.Name = "mnuAllFileSave"
        Me.mnuAllFileSave.Size = New System.Drawing.Size(222, 22)
        Me.mnuAllFileSave.Text = "全てのファイルを上書き保存(&L)"
        '
        'mnuAllFileExit
        '
        Me.mnuAllFileExit.Name = "mnuAllFileExit"
        Me.mnuAllFileExit.Size = New System.Drawing.Size(222, 22)
        Me.mnuAllFileExit.Text = "全て終了(&Q)"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUndo, Me.ToolStripSeparator2, Me.mnuCutOnlyChecked, Me.mnuCopyOnlyChecked, Me.ToolStripSeparator3, Me.mnuAllCheck, Me.mnuAllUnCheck, Me.mnuCheckCondition, Me.ToolStripSeparator4, Me.mnuAttributeEditor, Me.ToolStripSeparator5, Me.mnuReload})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(57, 20)
        Me.mnuEdit.Text = "編集(&E)"
        '
        'mnuUndo
        '
        Me.mnuUndo.Name = "mnuUndo"
        Me.mnuUndo.ShortcutKeyDisplayString = ""
        Me.mnuUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.mnuUndo.Size = New System.Drawing.Size(319, 22)
        Me.mnuUndo.Text = "元に戻す(&U)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(316, 6)
        '
        'mnuCutOnlyChecked
        '
        Me.mnuCutOnlyChecked.Name = "mnuCutOnlyChecked"
        Me.mnuCutOnlyChecked.Size = New System.Drawing.Size(319, 22)
        Me.mnuCutOnlyChecked.Text = "トップノードからチェックされているノードだけ切り取り(&X)"
        '
        'mnuCopyOnlyChecked
        '
        Me.mnuCopyOnlyChecked.Name = "mnuCopyOnlyChecked"
        Me.mnuCopyOnlyChecked.Size = New System.Drawing.Size(319, 22)
        Me.mnuCopyOnlyChecked.Text = "トップノードからチェックされているノードだけコピー(&C)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(316, 6)
        '
        'mnuAllCheck
        '
        Me.mnuAllCheck.Name = "mnuAllCheck"
        Me.mnuAllCheck.Size = New System.Drawing.Size(319, 22)
        Me.mnuAllCheck.Text = "トップノードからすべてチェック(&A)"
        '
        'mnuAllUnCheck
        '
        Me.mnuAllUnCheck.Name = "mnuAllUnCheck"
        Me.mnuAllUnCheck.Size = New System.Drawing.Size(319, 22)
        Me.mnuAllUnCheck.Text = "トップノードからすべてチェックを外す(&N)"
        '
        'mnuCheckCondition
        '
        Me.mnuCheckCondition.Name = "mnuCheckCondition"
        Me.mnuCheckCondition.Size = New System.Drawing.Size(319, 22)
        Me.mnuCheckCondition.Text = "トップノードから条件を指定してチェック(&J)..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(316, 6)
        '
        'mnuAttributeEditor
        '
        Me.mnuAttributeEditor.Name = "mnuAttributeEditor"
        Me.mnuAttributeEditor.Size = New System.Drawing.Size(319, 22)
        Me.mnuAttributeEditor.Text = "トップノードから一括編集(&B)..."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(316, 6)
        '
        'mnuReload
        '
        Me.mnuReload.Name = "mnuReload"
        Me.mnuReload.Size = New System.Drawing.Size(319, 22)
        Me.mnuReload.Text = "再読み込み(&R)"
        '
        'mnuTool
        '
        Me.mnuTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolLibrary, Me.mnuVTagBatchReplace, Me.mnuToolSetting, Me.mnuOpenBrowser})
        Me.mnuTool.Name = "mnuTool"
        Me.mnuTool.Size = New System.Drawing.Size(60, 20)
        Me.mnuTool.Text = "ツール(&T)"
        '
        'mnuToolLibrary
        '
        Me.mnuToolLibrary.Name = "mnuToolLibrary"
        Me.mnuToolLibrary.Size = New System.Drawing.Size(212, 22)
        Me.mnuToolLibrary.Text = "ライブラリ(&L)..."
        '
        'mnuVTagBatchReplace
        '
        Me.mnuVTagBatchReplace.Name = "mnuVTagBatchReplace"
        Me.mnuVTagBatchReplace.Size = New System.Drawing.Size(212, 22)
        Me.mnuVTagBatchReplace.Text = "仮想タグ一括置換処理(&V)..."
        '
        'mnuToolSetting
        '
        Me.mnuToolSetting.Name = "mnuToolSetting"
        Me.mnuToolSetting.Size = New System.Drawing.Size(212, 22)
        Me.mnuToolSetting.Text = "設定(&S)..."
        '
        'mnuOpenBrowser
        '
        Me.mnuOpenBrowser.Name = "mnuOpenBrowser"
        Me.mnuOpenBrowser.ShortcutKeys = System.Windows.Forms.Keys.F10
        Me.mnuOpenBrowser.Size = New System.Drawing.Size(212, 22)
        Me.mnuOpenBrowser.Text = "ブラウザで開く"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAbout, Me.mnuHelpIndex})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(65, 20)
        Me.mnuHelp.Text = "ヘルプ(&H)"
        '
        'mnuAbout
        '
        Me.mnuAbout.ForeColor = System.Drawing.SystemColors.ControlText
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(167, 22)
        Me.mnuAbout.Text = "バージョン情報(&A)..."
        '
        'mnuHelpIndex
        '
        Me.mnuHelpIndex.Name = "mnuHelpIndex"
        Me.mnuHelpIndex.Size = New System.Drawing.Size(167, 22)
        Me.mnuHelpIndex.Text = "目次(&C)"
        '
        'ImageListOfDrag
        '
        Me.ImageListOfDrag.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListOfDrag.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageListOfDrag.TransparentColor = System.Drawing.Color.Transparent
        '
        'Timer1
        '
        Me.Timer1.Interval = 50
        '
        'Timer2
        '
        Me.Timer2.Interval = 600
        '
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.NotifyFilter = System.IO.NotifyFilters.LastWrite
        Me.FileSystemWatcher1.SynchronizingObject = Me
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "属性名"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 66
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "値"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn2.Width = 42
        '
        'FormMarkupMain
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1011, 673)
        Me.Controls.Add(Me.PanelBase)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(420, 150)
        Me.Name = "FormMarkupMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MarkupTree"
        Me.PanelBase.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.PanelConditionalSection.ResumeLayout(False)
        Me.PanelConditionalSection.PerformLayout()
        Me.PanelTop.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.PanelComment.ResumeLayout(False)
        Me.PanelComment.PerformLayout()
        Me.PanelGeneric.ResumeLayout(False)
        CType(Me.grdMarkupProperty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTag.ResumeLayout(False)
        Me.PanelTag.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.PanelCss.ResumeLayout(False)
        CType(Me.grdCssProperty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelSelector.ResumeLayout(False)
        Me.PanelSelector.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.PanelText.ResumeLayout(False)
        Me.PanelText.PerformLayout()
        Me.PanelQuestion.ResumeLayout(False)
        Me.PanelQuestion.PerformLayout()
        Me.PanelScript.ResumeLayout(False)
        Me.PanelScript.PerformLayout()
        Me.PanelStyle.ResumeLayout(False)
        Me.PanelStyle.PerformLayout()
        Me.PanelExclamation.ResumeLayout(False)
        Me.PanelExclamation.PerformLayout()
        Me.PanelInnerScript.ResumeLayout(False)
        Me.PanelInnerScript.PerformLayout()
        Me.PanelAtRule.ResumeLayout(False)
        Me.PanelAtRule.PerformLayout()
        Me.PanelExclusion.ResumeLayout(False)
        Me.PanelExclusion.PerformLayout()
        Me.PanelTagPath.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
