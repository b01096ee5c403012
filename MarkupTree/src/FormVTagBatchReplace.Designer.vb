<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVTagBatchReplace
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVTagBatchReplace))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnTargetClear = New System.Windows.Forms.Button()
        Me.btnExec = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblSyncMessage = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lstReplaceVTag = New System.Windows.Forms.ListBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblReplaceVTag = New System.Windows.Forms.Label()
        Me.livTarget = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnTargetClear)
        Me.Panel1.Controls.Add(Me.btnExec)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 376)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(627, 38)
        Me.Panel1.TabIndex = 0
        '
        'btnTargetClear
        '
        Me.btnTargetClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTargetClear.Location = New System.Drawing.Point(5, 6)
        Me.btnTargetClear.Name = "btnTargetClear"
        Me.btnTargetClear.Size = New System.Drawing.Size(130, 27)
        Me.btnTargetClear.TabIndex = 0
        Me.btnTargetClear.Text = "置換対象をクリア"
        Me.btnTargetClear.UseVisualStyleBackColor = True
        '
        'btnExec
        '
        Me.btnExec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExec.Location = New System.Drawing.Point(442, 6)
        Me.btnExec.Name = "btnExec"
        Me.btnExec.Size = New System.Drawing.Size(87, 27)
        Me.btnExec.TabIndex = 1
        Me.btnExec.Text = "実行"
        Me.btnExec.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(535, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 27)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "閉じる"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblSyncMessage)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel2.Size = New System.Drawing.Size(627, 65)
        Me.Panel2.TabIndex = 1
        '
        'lblSyncMessage
        '
        Me.lblSyncMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSyncMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSyncMessage.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSyncMessage.Location = New System.Drawing.Point(3, 3)
        Me.lblSyncMessage.Name = "lblSyncMessage"
        Me.lblSyncMessage.Size = New System.Drawing.Size(621, 59)
        Me.lblSyncMessage.TabIndex = 0
        Me.lblSyncMessage.Text = "仮想タグ一括置換処理"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 65)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstReplaceVTag)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel3)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.livTarget)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel4)
        Me.SplitContainer1.Size = New System.Drawing.Size(627, 311)
        Me.SplitContainer1.SplitterDistance = 139
        Me.SplitContainer1.TabIndex = 2
        '
        'lstReplaceVTag
        '
        Me.lstReplaceVTag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstReplaceVTag.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstReplaceVTag.FormattingEnabled = True
        Me.lstReplaceVTag.Location = New System.Drawing.Point(0, 33)
        Me.lstReplaceVTag.Name = "lstReplaceVTag"
        Me.lstReplaceVTag.Size = New System.Drawing.Size(627, 106)
        Me.lstReplaceVTag.TabIndex = 1
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lblReplaceVTag)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel3.Size = New System.Drawing.Size(627, 33)
        Me.Panel3.TabIndex = 0
        '
        'lblReplaceVTag
        '
        Me.lblReplaceVTag.AutoSize = True
        Me.lblReplaceVTag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblReplaceVTag.Location = New System.Drawing.Point(3, 3)
        Me.lblReplaceVTag.Name = "lblReplaceVTag"
        Me.lblReplaceVTag.Size = New System.Drawing.Size(94, 12)
        Me.lblReplaceVTag.TabIndex = 0
        Me.lblReplaceVTag.Text = "置換対象仮想タグ"
        '
        'livTarget
        '
        Me.livTarget.AllowDrop = True
        Me.livTarget.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader4, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.livTarget.Dock = System.Windows.Forms.DockStyle.Fill
        Me.livTarget.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.livTarget.Location = New System.Drawing.Point(0, 40)
        Me.livTarget.Name = "livTarget"
        Me.livTarget.Size = New System.Drawing.Size(627, 128)
        Me.livTarget.TabIndex = 1
        Me.livTarget.UseCompatibleStateImageBehavior = False
        Me.livTarget.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ファイル"
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "パス"
        Me.ColumnHeader4.Width = 210
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "結果"
        Me.ColumnHeader2.Width = 43
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "メッセージ"
        Me.ColumnHeader3.Width = 228
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lblTarget)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel4.Size = New System.Drawing.Size(627, 40)
        Me.Panel4.TabIndex = 0
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTarget.Location = New System.Drawing.Point(3, 3)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(53, 12)
        Me.lblTarget.TabIndex = 0
        Me.lblTarget.Text = "置換対象"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.ToolStripProgressBar1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 414)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(627, 22)
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(510, 17)
        Me.StatusLabel.Spring = True
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
        '
        'FormVTagBatchReplace
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(627, 436)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Panel2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(361, 354)
        Me.Name = "FormVTagBatchReplace"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MrakupTree 仮想タグ一括置換処理"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents btnTargetClear As Button
    Friend WithEvents btnExec As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblSyncMessage As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents lblTarget As Label
    Friend WithEvents lstReplaceVTag As ListBox
    Friend WithEvents Panel4 As Panel
    Friend WithEvents lblReplaceVTag As Label
    Friend WithEvents livTarget As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents StatusLabel As ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As ToolStripProgressBar
End Class
