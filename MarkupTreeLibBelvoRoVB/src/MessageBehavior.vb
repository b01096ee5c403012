''' <summary>
''' メッセージの出力先（ラベル、リスト、ログなど）
''' </summary>
Public Interface MessageBehavior
    '-----------------------------------------------------------------------
    '   [Sub] Output        メッセージ出力
    '       Parameters  vMessage    出力メッセージ
    '                   vKey        出力先ごとのキー
    '-----------------------------------------------------------------------
    Sub Output(vMessage As String, Optional vKey As String = "")
End Interface
