<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormAttributeEditor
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAttributeEditor))
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.chkChangeProperty = New System.Windows.Forms.CheckBox()
        Me.chkIncremental = New System.Windows.Forms.CheckBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lstIdent = New System.Windows.Forms.CheckedListBox()
        Me.PanelCss = New System.Windows.Forms.Panel()
        Me.grdCssProperty = New MarkupTreeLib.BelvoRo.VB.CustomDataGridView()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.txtSelector = New System.Windows.Forms.TextBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PanelGeneric = New System.Windows.Forms.Panel()
        Me.grdMarkupProperty = New MarkupTreeLib.BelvoRo.VB.CustomDataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtTag = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.txtTargetString = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.txtTargetLevel = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuClearAttribute = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteAttribute = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdateAttributePartialDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdateAttribute = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdateAttributeAddValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdateIdent = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelBottom.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.PanelCss.SuspendLayout()
        CType(Me.grdCssProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.PanelGeneric.SuspendLayout()
        CType(Me.grdMarkupProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.chkChangeProperty)
        Me.PanelBottom.Controls.Add(Me.chkIncremental)
        Me.PanelBottom.Controls.Add(Me.btnClose)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(0, 334)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(716, 34)
        Me.PanelBottom.TabIndex = 0
        '
        'chkChangeProperty
        '
        Me.chkChangeProperty.AutoSize = True
        Me.chkChangeProperty.Checked = True
        Me.chkChangeProperty.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkChangeProperty.Location = New System.Drawing.Point(270, 11)
        Me.chkChangeProperty.Name = "chkChangeProperty"
        Me.chkChangeProperty.Size = New System.Drawing.Size(169, 16)
        Me.chkChangeProperty.TabIndex = 5
        Me.chkChangeProperty.Text = "リスト選択時に内容を表示する"
        Me.chkChangeProperty.UseVisualStyleBackColor = True
        '
        'chkIncremental
        '
        Me.chkIncremental.AutoSize = True
        Me.chkIncremental.Checked = True
        Me.chkIncremental.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncremental.Location = New System.Drawing.Point(10, 11)
        Me.chkIncremental.Name = "chkIncremental"
        Me.chkIncremental.Size = New System.Drawing.Size(162, 16)
        Me.chkIncremental.TabIndex = 4
        Me.chkIncremental.Text = "対象をリアルタイムに表示する"
        Me.chkIncremental.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(631, 4)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(82, 27)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 31)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstIdent)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelCss)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelGeneric)
        Me.SplitContainer1.Size = New System.Drawing.Size(716, 303)
        Me.SplitContainer1.SplitterDistance = 338
        Me.SplitContainer1.TabIndex = 1
        '
        'lstIdent
        '
        Me.lstIdent.DisplayMember = "Text"
        Me.lstIdent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstIdent.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstIdent.FormattingEnabled = True
        Me.lstIdent.HorizontalScrollbar = True
        Me.lstIdent.Location = New System.Drawing.Point(0, 0)
        Me.lstIdent.Name = "lstIdent"
        Me.lstIdent.Size = New System.Drawing.Size(338, 303)
        Me.lstIdent.TabIndex = 1
        '
        'PanelCss
        '
        Me.PanelCss.Controls.Add(Me.grdCssProperty)
        Me.PanelCss.Controls.Add(Me.Panel4)
        Me.PanelCss.Location = New System.Drawing.Point(25, 140)
        Me.PanelCss.Name = "PanelCss"
        Me.PanelCss.Size = New System.Drawing.Size(252, 85)
        Me.PanelCss.TabIndex = 3
        '
        'grdCssProperty
        '
        Me.grdCssProperty.AllowDrop = True
        Me.grdCssProperty.BackgroundColor = System.Drawing.Color.LightGray
        Me.grdCssProperty.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.grdCssProperty.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCssProperty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdCssProperty.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.grdCssProperty.Location = New System.Drawing.Point(0, 33)
        Me.grdCssProperty.Name = "grdCssProperty"
        Me.grdCssProperty.RowTemplate.Height = 21
        Me.grdCssProperty.Size = New System.Drawing.Size(252, 52)
        Me.grdCssProperty.TabIndex = 2
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.txtSelector)
        Me.Panel4.Controls.Add(Me.Panel5)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel4.Size = New System.Drawing.Size(252, 33)
        Me.Panel4.TabIndex = 0
        '
        'txtSelector
        '
        Me.txtSelector.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSelector.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSelector.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtSelector.Location = New System.Drawing.Point(62, 3)
        Me.txtSelector.Name = "txtSelector"
        Me.txtSelector.Size = New System.Drawing.Size(187, 25)
        Me.txtSelector.TabIndex = 1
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
        'PanelGeneric
        '
        Me.PanelGeneric.Controls.Add(Me.grdMarkupProperty)
        Me.PanelGeneric.Controls.Add(Me.Panel1)
        Me.PanelGeneric.Location = New System.Drawing.Point(25, 17)
        Me.PanelGeneric.Name = "PanelGeneric"
        Me.PanelGeneric.Size = New System.Drawing.Size(252, 96)
        Me.PanelGeneric.TabIndex = 2
        '
        'grdMarkupProperty
        '
        Me.grdMarkupProperty.AllowDrop = True
        Me.grdMarkupProperty.BackgroundColor = System.Drawing.Color.LightGray
        Me.grdMarkupProperty.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.grdMarkupProperty.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdMarkupProperty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdMarkupProperty.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.grdMarkupProperty.Location = New System.Drawing.Point(0, 33)
        Me.grdMarkupProperty.Name = "grdMarkupProperty"
        Me.grdMarkupProperty.RowTemplate.Height = 21
        Me.grdMarkupProperty.Size = New System.Drawing.Size(252, 63)
        Me.grdMarkupProperty.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtTag)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(252, 33)
        Me.Panel1.TabIndex = 0
        '
        'txtTag
        '
        Me.txtTag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtTag.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTag.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtTag.Location = New System.Drawing.Point(41, 3)
        Me.txtTag.Name = "txtTag"
        Me.txtTag.Size = New System.Drawing.Size(208, 25)
        Me.txtTag.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(38, 27)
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
        'ToolStrip2
        '
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.txtTargetString, Me.ToolStripLabel2, Me.txtTargetLevel, Me.ToolStripButton2, Me.ToolStripSeparator1, Me.ToolStripDropDownButton1})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(716, 31)
        Me.ToolStrip2.TabIndex = 0
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(67, 28)
        Me.ToolStripLabel1.Text = "対象文字列"
        '
        'txtTargetString
        '
        Me.txtTargetString.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTargetString.Margin = New System.Windows.Forms.Padding(1, 4, 1, 4)
        Me.txtTargetString.Name = "txtTargetString"
        Me.txtTargetString.Size = New System.Drawing.Size(200, 23)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(60, 28)
        Me.ToolStripLabel2.Text = "対象レベル"
        '
        'txtTargetLevel
        '
        Me.txtTargetLevel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTargetLevel.Name = "txtTargetLevel"
        Me.txtTargetLevel.Size = New System.Drawing.Size(100, 31)
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(35, 28)
        Me.ToolStripButton2.Text = "検索"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuClearAttribute, Me.mnuDeleteAttribute, Me.mnuUpdateAttributePartialDelete, Me.mnuUpdateAttribute, Me.mnuUpdateAttributeAddValue, Me.mnuUpdateIdent})
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(102, 28)
        Me.ToolStripDropDownButton1.Text = "一括処理の実行"
        '
        'mnuClearAttribute
        '
        Me.mnuClearAttribute.Name = "mnuClearAttribute"
        Me.mnuClearAttribute.Size = New System.Drawing.Size(168, 22)
        Me.mnuClearAttribute.Text = "全属性を消去"
        '
        'mnuDeleteAttribute
        '
        Me.mnuDeleteAttribute.Name = "mnuDeleteAttribute"
        Me.mnuDeleteAttribute.Size = New System.Drawing.Size(168, 22)
        Me.mnuDeleteAttribute.Text = "属性を消去"
        '
        'mnuUpdateAttributePartialDelete
        '
        Me.mnuUpdateAttributePartialDelete.Name = "mnuUpdateAttributePartialDelete"
        Me.mnuUpdateAttributePartialDelete.Size = New System.Drawing.Size(168, 22)
        Me.mnuUpdateAttributePartialDelete.Text = "属性値の部分削除"
        '
        'mnuUpdateAttribute
        '
        Me.mnuUpdateAttribute.Name = "mnuUpdateAttribute"
        Me.mnuUpdateAttribute.Size = New System.Drawing.Size(168, 22)
        Me.mnuUpdateAttribute.Text = "属性値を上書き"
        '
        'mnuUpdateAttributeAddValue
        '
        Me.mnuUpdateAttributeAddValue.Name = "mnuUpdateAttributeAddValue"
        Me.mnuUpdateAttributeAddValue.Size = New System.Drawing.Size(168, 22)
        Me.mnuUpdateAttributeAddValue.Text = "属性値に追加"
        '
        'mnuUpdateIdent
        '
        Me.mnuUpdateIdent.Name = "mnuUpdateIdent"
        Me.mnuUpdateIdent.Size = New System.Drawing.Size(168, 22)
        Me.mnuUpdateIdent.Text = "タグを変更"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'FormAttributeEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(716, 368)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.PanelBottom)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(500, 200)
        Me.Name = "FormAttributeEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MrakupTree 属性一括編集"
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelBottom.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.PanelCss.ResumeLayout(False)
        CType(Me.grdCssProperty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.PanelGeneric.ResumeLayout(False)
        CType(Me.grdMarkupProperty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelBottom As Panel
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents PanelGeneric As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents txtTag As TextBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents lstIdent As CheckedListBox
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents btnClose As Button
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents txtTargetString As ToolStripTextBox
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripLabel2 As ToolStripLabel
    Friend WithEvents txtTargetLevel As ToolStripTextBox
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripDropDownButton1 As ToolStripDropDownButton
    Friend WithEvents mnuClearAttribute As ToolStripMenuItem
    Friend WithEvents mnuUpdateAttribute As ToolStripMenuItem
    Friend WithEvents mnuUpdateIdent As ToolStripMenuItem
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents PanelCss As Panel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents txtSelector As TextBox
    Friend WithEvents Panel5 As Panel
    Friend WithEvents Label6 As Label
    Friend WithEvents chkChangeProperty As CheckBox
    Friend WithEvents chkIncremental As CheckBox
    Friend WithEvents mnuDeleteAttribute As ToolStripMenuItem
    Friend WithEvents mnuUpdateAttributeAddValue As ToolStripMenuItem
    Friend WithEvents mnuUpdateAttributePartialDelete As ToolStripMenuItem
    Friend WithEvents grdMarkupProperty As MarkupTreeLib.BelvoRo.VB.CustomDataGridView
    Friend WithEvents grdCssProperty As MarkupTreeLib.BelvoRo.VB.CustomDataGridView
End Class
