<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormIncrementalSearch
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
        Me.lstWords = New System.Windows.Forms.ListBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lstWords
        '
        Me.lstWords.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstWords.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstWords.FormattingEnabled = True
        Me.lstWords.ItemHeight = 18
        Me.lstWords.Location = New System.Drawing.Point(0, 0)
        Me.lstWords.Name = "lstWords"
        Me.lstWords.Size = New System.Drawing.Size(175, 220)
        Me.lstWords.TabIndex = 0
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'FormIncrementalSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(175, 220)
        Me.Controls.Add(Me.lstWords)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FormIncrementalSearch"
        Me.ShowInTaskbar = False
        Me.Text = "FormIncrementalSearch"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer1 As Timer
    Public WithEvents lstWords As ListBox
End Class
