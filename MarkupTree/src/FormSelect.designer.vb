<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSelect
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSelect))
        Me.chkTag = New System.Windows.Forms.CheckBox()
        Me.chkText = New System.Windows.Forms.CheckBox()
        Me.chkScript = New System.Windows.Forms.CheckBox()
        Me.chkStyle = New System.Windows.Forms.CheckBox()
        Me.chkComment = New System.Windows.Forms.CheckBox()
        Me.chkInnerScript = New System.Windows.Forms.CheckBox()
        Me.txtSearchString = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkRegExp = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreCase = New System.Windows.Forms.CheckBox()
        Me.cboAction = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.PanelCondition = New System.Windows.Forms.Panel()
        Me.GroupCssType = New System.Windows.Forms.GroupBox()
        Me.chkCssSelector = New System.Windows.Forms.CheckBox()
        Me.chkCssAtRule = New System.Windows.Forms.CheckBox()
        Me.chkCssComment = New System.Windows.Forms.CheckBox()
        Me.chkCssExclusion = New System.Windows.Forms.CheckBox()
        Me.GroupMarkupType = New System.Windows.Forms.GroupBox()
        Me.chkConditionalSection = New System.Windows.Forms.CheckBox()
        Me.chkQuestion = New System.Windows.Forms.CheckBox()
        Me.chkExclamation = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pnlNode2 = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cboTargetNode = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboTargetNo = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlNode1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rdoTargetNode2 = New System.Windows.Forms.RadioButton()
        Me.rdoTargetNode1 = New System.Windows.Forms.RadioButton()
        Me.btnAddCondition = New System.Windows.Forms.Button()
        Me.chkBeforeUnCheck = New System.Windows.Forms.CheckBox()
        Me.btnDeleteCondition = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lstIdent = New System.Windows.Forms.ListBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PanelCondition.SuspendLayout()
        Me.GroupCssType.SuspendLayout()
        Me.GroupMarkupType.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlNode2.SuspendLayout()
        Me.pnlNode1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkTag
        '
        Me.chkTag.AutoSize = True
        Me.chkTag.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkTag.Location = New System.Drawing.Point(6, 18)
        Me.chkTag.Name = "chkTag"
        Me.chkTag.Size = New System.Drawing.Size(51, 22)
        Me.chkTag.TabIndex = 4
        Me.chkTag.Text = "タグ"
        Me.chkTag.UseVisualStyleBackColor = True
        '
        'chkText
        '
        Me.chkText.AutoSize = True
        Me.chkText.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkText.Location = New System.Drawing.Point(59, 18)
        Me.chkText.Name = "chkText"
        Me.chkText.Size = New System.Drawing.Size(75, 22)
        Me.chkText.TabIndex = 5
        Me.chkText.Text = "テキスト"
        Me.chkText.UseVisualStyleBackColor = True
        '
        'chkScript
        '
        Me.chkScript.AutoSize = True
        Me.chkScript.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkScript.Location = New System.Drawing.Point(135, 18)
        Me.chkScript.Name = "chkScript"
        Me.chkScript.Size = New System.Drawing.Size(87, 22)
        Me.chkScript.TabIndex = 6
        Me.chkScript.Text = "スクリプト"
        Me.chkScript.UseVisualStyleBackColor = True
        '
        'chkStyle
        '
        Me.chkStyle.AutoSize = True
        Me.chkStyle.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkStyle.Location = New System.Drawing.Point(221, 18)
        Me.chkStyle.Name = "chkStyle"
        Me.chkStyle.Size = New System.Drawing.Size(111, 22)
        Me.chkStyle.TabIndex = 7
        Me.chkStyle.Text = "スタイルシート"
        Me.chkStyle.UseVisualStyleBackColor = True
        '
        'chkComment
        '
        Me.chkComment.AutoSize = True
        Me.chkComment.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkComment.Location = New System.Drawing.Point(6, 47)
        Me.chkComment.Name = "chkComment"
        Me.chkComment.Size = New System.Drawing.Size(75, 22)
        Me.chkComment.TabIndex = 8
        Me.chkComment.Text = "コメント"
        Me.chkComment.UseVisualStyleBackColor = True
        '
        'chkInnerScript
        '
        Me.chkInnerScript.AutoSize = True
        Me.chkInnerScript.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkInnerScript.Location = New System.Drawing.Point(285, 47)
        Me.chkInnerScript.Name = "chkInnerScript"
        Me.chkInnerScript.Size = New System.Drawing.Size(75, 22)
        Me.chkInnerScript.TabIndex = 12
        Me.chkInnerScript.Text = "ASP,PHP"
        Me.chkInnerScript.UseVisualStyleBackColor = True
        '
        'txtSearchString
        '
        Me.txtSearchString.Location = New System.Drawing.Point(7, 204)
        Me.txtSearchString.Name = "txtSearchString"
        Me.txtSearchString.Size = New System.Drawing.Size(370, 19)
        Me.txtSearchString.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 185)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "検索文字(部分一致)"
        '
        'chkRegExp
        '
        Me.chkRegExp.AutoSize = True
        Me.chkRegExp.Location = New System.Drawing.Point(11, 235)
        Me.chkRegExp.Name = "chkRegExp"
        Me.chkRegExp.Size = New System.Drawing.Size(72, 16)
        Me.chkRegExp.TabIndex = 7
        Me.chkRegExp.Text = "正規表現"
        Me.chkRegExp.UseVisualStyleBackColor = True
        '
        'chkIgnoreCase
        '
        Me.chkIgnoreCase.AutoSize = True
        Me.chkIgnoreCase.Enabled = False
        Me.chkIgnoreCase.Location = New System.Drawing.Point(98, 235)
        Me.chkIgnoreCase.Name = "chkIgnoreCase"
        Me.chkIgnoreCase.Size = New System.Drawing.Size(158, 16)
        Me.chkIgnoreCase.TabIndex = 8
        Me.chkIgnoreCase.Text = "大文字小文字を区別しない"
        Me.chkIgnoreCase.UseVisualStyleBackColor = True
        '
        'cboAction
        '
        Me.cboAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAction.FormattingEnabled = True
        Me.cboAction.Location = New System.Drawing.Point(38, 310)
        Me.cboAction.Name = "cboAction"
        Me.cboAction.Size = New System.Drawing.Size(367, 20)
        Me.cboAction.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 313)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "動作"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(425, 6)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 27)
        Me.btnOk.TabIndex = 32
        Me.btnOk.Text = "実行"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(520, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 27)
        Me.btnCancel.TabIndex = 33
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Location = New System.Drawing.Point(3, 15)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(402, 289)
        Me.TabControl1.TabIndex = 0
        '
        'PanelCondition
        '
        Me.PanelCondition.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.PanelCondition.Controls.Add(Me.GroupCssType)
        Me.PanelCondition.Controls.Add(Me.GroupMarkupType)
        Me.PanelCondition.Controls.Add(Me.GroupBox1)
        Me.PanelCondition.Controls.Add(Me.chkIgnoreCase)
        Me.PanelCondition.Controls.Add(Me.chkRegExp)
        Me.PanelCondition.Controls.Add(Me.txtSearchString)
        Me.PanelCondition.Controls.Add(Me.Label1)
        Me.PanelCondition.Location = New System.Drawing.Point(6, 8)
        Me.PanelCondition.Name = "PanelCondition"
        Me.PanelCondition.Size = New System.Drawing.Size(399, 279)
        Me.PanelCondition.TabIndex = 0
        '
        'GroupCssType
        '
        Me.GroupCssType.Controls.Add(Me.chkCssSelector)
        Me.GroupCssType.Controls.Add(Me.chkCssAtRule)
        Me.GroupCssType.Controls.Add(Me.chkCssComment)
        Me.GroupCssType.Controls.Add(Me.chkCssExclusion)
        Me.GroupCssType.Location = New System.Drawing.Point(2, 185)
        Me.GroupCssType.Name = "GroupCssType"
        Me.GroupCssType.Size = New System.Drawing.Size(389, 79)
        Me.GroupCssType.TabIndex = 5
        Me.GroupCssType.TabStop = False
        Me.GroupCssType.Text = "種類"
        '
        'chkCssSelector
        '
        Me.chkCssSelector.AutoSize = True
        Me.chkCssSelector.Location = New System.Drawing.Point(13, 18)
        Me.chkCssSelector.Name = "chkCssSelector"
        Me.chkCssSelector.Size = New System.Drawing.Size(59, 16)
        Me.chkCssSelector.TabIndex = 4
        Me.chkCssSelector.Text = "セレクタ"
        Me.chkCssSelector.UseVisualStyleBackColor = True
        '
        'chkCssAtRule
        '
        Me.chkCssAtRule.AutoSize = True
        Me.chkCssAtRule.Location = New System.Drawing.Point(96, 18)
        Me.chkCssAtRule.Name = "chkCssAtRule"
        Me.chkCssAtRule.Size = New System.Drawing.Size(62, 16)
        Me.chkCssAtRule.TabIndex = 5
        Me.chkCssAtRule.Text = "@ルール"
        Me.chkCssAtRule.UseVisualStyleBackColor = True
        '
        'chkCssComment
        '
        Me.chkCssComment.AutoSize = True
        Me.chkCssComment.Location = New System.Drawing.Point(182, 18)
        Me.chkCssComment.Name = "chkCssComment"
        Me.chkCssComment.Size = New System.Drawing.Size(57, 16)
        Me.chkCssComment.TabIndex = 8
        Me.chkCssComment.Text = "コメント"
        Me.chkCssComment.UseVisualStyleBackColor = True
        '
        'chkCssExclusion
        '
        Me.chkCssExclusion.AutoSize = True
        Me.chkCssExclusion.Location = New System.Drawing.Point(263, 18)
        Me.chkCssExclusion.Name = "chkCssExclusion"
        Me.chkCssExclusion.Size = New System.Drawing.Size(96, 16)
        Me.chkCssExclusion.TabIndex = 7
        Me.chkCssExclusion.Text = "解析除外文字"
        Me.chkCssExclusion.UseVisualStyleBackColor = True
        '
        'GroupMarkupType
        '
        Me.GroupMarkupType.Controls.Add(Me.chkConditionalSection)
        Me.GroupMarkupType.Controls.Add(Me.chkQuestion)
        Me.GroupMarkupType.Controls.Add(Me.chkExclamation)
        Me.GroupMarkupType.Controls.Add(Me.chkTag)
        Me.GroupMarkupType.Controls.Add(Me.chkText)
        Me.GroupMarkupType.Controls.Add(Me.chkComment)
        Me.GroupMarkupType.Controls.Add(Me.chkStyle)
        Me.GroupMarkupType.Controls.Add(Me.chkScript)
        Me.GroupMarkupType.Controls.Add(Me.chkInnerScript)
        Me.GroupMarkupType.Location = New System.Drawing.Point(2, 106)
        Me.GroupMarkupType.Name = "GroupMarkupType"
        Me.GroupMarkupType.Size = New System.Drawing.Size(389, 73)
        Me.GroupMarkupType.TabIndex = 4
        Me.GroupMarkupType.TabStop = False
        Me.GroupMarkupType.Text = "種類"
        '
        'chkConditionalSection
        '
        Me.chkConditionalSection.AutoSize = True
        Me.chkConditionalSection.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkConditionalSection.Location = New System.Drawing.Point(165, 47)
        Me.chkConditionalSection.Name = "chkConditionalSection"
        Me.chkConditionalSection.Size = New System.Drawing.Size(111, 22)
        Me.chkConditionalSection.TabIndex = 11
        Me.chkConditionalSection.Text = "条件セクション"
        Me.chkConditionalSection.UseVisualStyleBackColor = True
        '
        'chkQuestion
        '
        Me.chkQuestion.AutoSize = True
        Me.chkQuestion.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkQuestion.Location = New System.Drawing.Point(91, 47)
        Me.chkQuestion.Name = "chkQuestion"
        Me.chkQuestion.Size = New System.Drawing.Size(57, 22)
        Me.chkQuestion.TabIndex = 10
        Me.chkQuestion.Text = "?宣言"
        Me.chkQuestion.UseVisualStyleBackColor = True
        '
        'chkExclamation
        '
        Me.chkExclamation.AutoSize = True
        Me.chkExclamation.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkExclamation.Location = New System.Drawing.Point(331, 18)
        Me.chkExclamation.Name = "chkExclamation"
        Me.chkExclamation.Size = New System.Drawing.Size(56, 22)
        Me.chkExclamation.TabIndex = 9
        Me.chkExclamation.Text = "!宣言"
        Me.chkExclamation.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.pnlNode2)
        Me.GroupBox1.Controls.Add(Me.pnlNode1)
        Me.GroupBox1.Controls.Add(Me.rdoTargetNode2)
        Me.GroupBox1.Controls.Add(Me.rdoTargetNode1)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(389, 94)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "条件の対象"
        '
        'pnlNode2
        '
        Me.pnlNode2.Controls.Add(Me.Label7)
        Me.pnlNode2.Controls.Add(Me.Label6)
        Me.pnlNode2.Controls.Add(Me.cboTargetNode)
        Me.pnlNode2.Controls.Add(Me.Label5)
        Me.pnlNode2.Controls.Add(Me.cboTargetNo)
        Me.pnlNode2.Controls.Add(Me.Label4)
        Me.pnlNode2.Location = New System.Drawing.Point(13, 37)
        Me.pnlNode2.Name = "pnlNode2"
        Me.pnlNode2.Size = New System.Drawing.Size(370, 51)
        Me.pnlNode2.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 33)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(55, 12)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "チェックする"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(194, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(153, 12)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "のノードが以下の条件の場合に"
        '
        'cboTargetNode
        '
        Me.cboTargetNode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTargetNode.FormattingEnabled = True
        Me.cboTargetNode.Location = New System.Drawing.Point(151, 5)
        Me.cboTargetNode.Name = "cboTargetNode"
        Me.cboTargetNode.Size = New System.Drawing.Size(40, 20)
        Me.cboTargetNode.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(118, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "階層"
        '
        'cboTargetNo
        '
        Me.cboTargetNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTargetNo.FormattingEnabled = True
        Me.cboTargetNo.Location = New System.Drawing.Point(83, 5)
        Me.cboTargetNo.Name = "cboTargetNo"
        Me.cboTargetNo.Size = New System.Drawing.Size(32, 20)
        Me.cboTargetNo.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 12)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "対象ノードの"
        '
        'pnlNode1
        '
        Me.pnlNode1.Controls.Add(Me.Label3)
        Me.pnlNode1.Location = New System.Drawing.Point(7, 52)
        Me.pnlNode1.Name = "pnlNode1"
        Me.pnlNode1.Size = New System.Drawing.Size(333, 36)
        Me.pnlNode1.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(197, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "以下の条件を満たしたノードをチェックする"
        '
        'rdoTargetNode2
        '
        Me.rdoTargetNode2.AutoSize = True
        Me.rdoTargetNode2.Location = New System.Drawing.Point(131, 18)
        Me.rdoTargetNode2.Name = "rdoTargetNode2"
        Me.rdoTargetNode2.Size = New System.Drawing.Size(47, 16)
        Me.rdoTargetNode2.TabIndex = 1
        Me.rdoTargetNode2.Text = "間接"
        Me.rdoTargetNode2.UseVisualStyleBackColor = True
        '
        'rdoTargetNode1
        '
        Me.rdoTargetNode1.AutoSize = True
        Me.rdoTargetNode1.Checked = True
        Me.rdoTargetNode1.Location = New System.Drawing.Point(15, 18)
        Me.rdoTargetNode1.Name = "rdoTargetNode1"
        Me.rdoTargetNode1.Size = New System.Drawing.Size(47, 16)
        Me.rdoTargetNode1.TabIndex = 0
        Me.rdoTargetNode1.TabStop = True
        Me.rdoTargetNode1.Text = "直接"
        Me.rdoTargetNode1.UseVisualStyleBackColor = True
        '
        'btnAddCondition
        '
        Me.btnAddCondition.Location = New System.Drawing.Point(3, 340)
        Me.btnAddCondition.Name = "btnAddCondition"
        Me.btnAddCondition.Size = New System.Drawing.Size(70, 27)
        Me.btnAddCondition.TabIndex = 11
        Me.btnAddCondition.Text = "条件追加"
        Me.btnAddCondition.UseVisualStyleBackColor = True
        '
        'chkBeforeUnCheck
        '
        Me.chkBeforeUnCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkBeforeUnCheck.AutoSize = True
        Me.chkBeforeUnCheck.Location = New System.Drawing.Point(143, 12)
        Me.chkBeforeUnCheck.Name = "chkBeforeUnCheck"
        Me.chkBeforeUnCheck.Size = New System.Drawing.Size(160, 16)
        Me.chkBeforeUnCheck.TabIndex = 30
        Me.chkBeforeUnCheck.Text = "実行前にすべてチェックを外す"
        Me.chkBeforeUnCheck.UseVisualStyleBackColor = True
        '
        'btnDeleteCondition
        '
        Me.btnDeleteCondition.Location = New System.Drawing.Point(79, 340)
        Me.btnDeleteCondition.Name = "btnDeleteCondition"
        Me.btnDeleteCondition.Size = New System.Drawing.Size(70, 27)
        Me.btnDeleteCondition.TabIndex = 12
        Me.btnDeleteCondition.Text = "条件削除"
        Me.btnDeleteCondition.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnAddCondition)
        Me.Panel2.Controls.Add(Me.btnDeleteCondition)
        Me.Panel2.Controls.Add(Me.cboAction)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.PanelCondition)
        Me.Panel2.Controls.Add(Me.TabControl1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(208, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(410, 403)
        Me.Panel2.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnPreview)
        Me.Panel3.Controls.Add(Me.chkBeforeUnCheck)
        Me.Panel3.Controls.Add(Me.btnCancel)
        Me.Panel3.Controls.Add(Me.btnOk)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 403)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(618, 40)
        Me.Panel3.TabIndex = 50
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreview.Location = New System.Drawing.Point(330, 6)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(90, 27)
        Me.btnPreview.TabIndex = 31
        Me.btnPreview.Text = "プレビュー"
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Panel5)
        Me.Panel4.Controls.Add(Me.Panel2)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.Panel4.Size = New System.Drawing.Size(618, 403)
        Me.Panel4.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.lstIdent)
        Me.Panel5.Controls.Add(Me.Panel6)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(4, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(204, 403)
        Me.Panel5.TabIndex = 20
        '
        'lstIdent
        '
        Me.lstIdent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstIdent.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstIdent.HorizontalScrollbar = True
        Me.lstIdent.ItemHeight = 18
        Me.lstIdent.Location = New System.Drawing.Point(0, 26)
        Me.lstIdent.Name = "lstIdent"
        Me.lstIdent.Size = New System.Drawing.Size(204, 377)
        Me.lstIdent.TabIndex = 2
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label8)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(204, 26)
        Me.Panel6.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 12)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "対象リスト"
        '
        'FormSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(618, 443)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(634, 446)
        Me.Name = "FormSelect"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MrakupTree 条件を指定してチェック"
        Me.PanelCondition.ResumeLayout(False)
        Me.PanelCondition.PerformLayout()
        Me.GroupCssType.ResumeLayout(False)
        Me.GroupCssType.PerformLayout()
        Me.GroupMarkupType.ResumeLayout(False)
        Me.GroupMarkupType.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlNode2.ResumeLayout(False)
        Me.pnlNode2.PerformLayout()
        Me.pnlNode1.ResumeLayout(False)
        Me.pnlNode1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkTag As System.Windows.Forms.CheckBox
    Friend WithEvents chkText As System.Windows.Forms.CheckBox
    Friend WithEvents chkScript As System.Windows.Forms.CheckBox
    Friend WithEvents chkStyle As System.Windows.Forms.CheckBox
    Friend WithEvents chkComment As System.Windows.Forms.CheckBox
    Friend WithEvents chkInnerScript As System.Windows.Forms.CheckBox
    Friend WithEvents txtSearchString As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkRegExp As System.Windows.Forms.CheckBox
    Friend WithEvents chkIgnoreCase As System.Windows.Forms.CheckBox
    Friend WithEvents cboAction As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlNode2 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboTargetNode As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboTargetNo As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnlNode1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rdoTargetNode2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoTargetNode1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnAddCondition As System.Windows.Forms.Button
    Friend WithEvents chkBeforeUnCheck As System.Windows.Forms.CheckBox
    Friend WithEvents btnDeleteCondition As System.Windows.Forms.Button
    Friend WithEvents GroupCssType As System.Windows.Forms.GroupBox
    Friend WithEvents chkCssSelector As System.Windows.Forms.CheckBox
    Friend WithEvents chkCssAtRule As System.Windows.Forms.CheckBox
    Friend WithEvents chkCssComment As System.Windows.Forms.CheckBox
    Friend WithEvents chkCssExclusion As System.Windows.Forms.CheckBox
    Friend WithEvents GroupMarkupType As System.Windows.Forms.GroupBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents PanelCondition As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents lstIdent As System.Windows.Forms.ListBox
    Friend WithEvents chkConditionalSection As System.Windows.Forms.CheckBox
    Friend WithEvents chkQuestion As System.Windows.Forms.CheckBox
    Friend WithEvents chkExclamation As System.Windows.Forms.CheckBox
End Class
