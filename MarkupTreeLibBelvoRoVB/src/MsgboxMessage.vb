' Shows each message in a modal message box, using the title and button style given at
' construction. The pressed button is discarded and the key is ignored.
Imports Microsoft.VisualBasic.MsgBoxResult

Public Class MsgboxMessage
    Implements MessageBehavior
    Private mTitle As String
    Private mButtons As MsgBoxStyle
    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '       Parameters  vTitle      タイトルバーに表示する内容を指定
    '                   vButtons    表示するボタンの種類を指定
    '-----------------------------------------------------------------------
    Public Sub New(vTitle As String, vButtons As MsgBoxStyle)
        mTitle = vTitle
        mButtons = vButtons
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Output        メッセージボックスに表示
    '       Parameters  vMessage    出力メッセージ
    '-----------------------------------------------------------------------
    Public Sub Output(vMessage As String, Optional vKey As String = "") Implements MessageBehavior.Output
        ' MsgBox returns only after the user closes the box.
        MsgBox(vMessage, mButtons, mTitle)
    End Sub

End Class
