''' <summary>
''' Passes each message to a LogClass through its Write method and ignores the key.
''' MessageControlClass calls this directly on the caller's thread instead of going through the
''' form.
''' </summary>
Public Class LogClassMessage
    Implements MessageBehavior
    Private mLog As LogClass
    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public Property Log As LogClass
        Get
            Log = mLog
        End Get
        Set(value As LogClass)
            mLog = value
        End Set
    End Property
    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '-----------------------------------------------------------------------
    '       Parameters  vLog    対象ログ
    '-----------------------------------------------------------------------
    Public Sub New(vLog As LogClass)
        mLog = vLog
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Output        ログに出力
    '       Parameters  vMessage    出力メッセージ
    '-----------------------------------------------------------------------
    Public Sub Output(vMessage As String, Optional vKey As String = "") Implements MessageBehavior.Output
        ' mLog must be set, by the constructor or the Log property, before the first call.
        mLog.Write(vMessage)
    End Sub

End Class
