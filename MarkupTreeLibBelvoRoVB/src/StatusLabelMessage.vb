''' <summary>
''' Shows the latest message in a ToolStripStatusLabel by replacing its text, and blanks it on
''' Clear. MessageControlClass calls both members through the form's Invoke, and its Clear
''' dispatcher does reach this type.
''' </summary>
Public Class StatusLabelMessage
    Implements MessageBehavior
    Private mStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public Property Control As System.Windows.Forms.ToolStripStatusLabel
        Get
            Control = mStatusLabel
        End Get
        Set(value As System.Windows.Forms.ToolStripStatusLabel)
            mStatusLabel = value
        End Set
    End Property
    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '       Parameters  vStatusLabel  対象ラベル
    '-----------------------------------------------------------------------
    Public Sub New(ByRef vStatusLabel As System.Windows.Forms.ToolStripStatusLabel)
        mStatusLabel = vStatusLabel
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Output        ラベルにテキスト格納
    '       Parameters  vMessage    出力メッセージ
    '-----------------------------------------------------------------------
    Public Sub Output(vMessage As String, Optional vKey As String = "") Implements MessageBehavior.Output
        ' vKey is ignored; each call overwrites the previous message.
        mStatusLabel.Text = (vMessage)
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Clear         クリア
    '-----------------------------------------------------------------------
    Public Sub Clear()
        ' Reached through MessageControlClass.Clear, unlike LabelMessage, which has no Clear.
        mStatusLabel.Text = ""
    End Sub
End Class
