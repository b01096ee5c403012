' Shows each message in a WinForms TextBox by replacing all of its text, so earlier messages are
' not kept.
Imports System.Windows.Forms

Public Class TextBoxMessage
    Implements MessageBehavior
    Private mTextBox As TextBox
    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public Property Control As TextBox
        Get
            Control = mTextBox
        End Get
        Set(value As TextBox)
            mTextBox = value
        End Set
    End Property
    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '       Parameters  vTextBox  対象テキストボックス
    '-----------------------------------------------------------------------
    Public Sub New(ByRef vTextBox As TextBox)
        mTextBox = vTextBox
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Output        テキストボックスにテキスト格納
    '       Parameters  vMessage    出力メッセージ
    '-----------------------------------------------------------------------
    Public Sub Output(vMessage As String, Optional vKey As String = "") Implements MessageBehavior.Output
        ' MessageControlClass passes vKey here, but it has no effect. MessageControlClass.Clear
        ' does not reach this type, so the text stays until the next message.
        mTextBox.Text = (vMessage)
    End Sub

End Class
