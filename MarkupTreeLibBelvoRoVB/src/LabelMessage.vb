' Shows each message in a WinForms Label by replacing its text, so only the latest message stays
' visible.
Imports System.Windows.Forms

Public Class LabelMessage
    Implements MessageBehavior
    Private mLabel As Label
    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public Property Control As Label
        Get
            Control = mLabel
        End Get
        Set(value As Label)
            mLabel = value
        End Set
    End Property
    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '       Parameters  vLabel  対象ラベル
    '-----------------------------------------------------------------------
    Public Sub New(ByRef vLabel As Label)
        mLabel = vLabel
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Output        ラベルにテキスト格納
    '       Parameters  vMessage    出力メッセージ
    '-----------------------------------------------------------------------
    Public Sub Output(vMessage As String, Optional vKey As String = "") Implements MessageBehavior.Output
        ' vKey is ignored. MessageControlClass runs this through the form's Invoke, so the label
        ' is set on its UI thread.
        mLabel.Text = (vMessage)
    End Sub

End Class
