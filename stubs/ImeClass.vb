' Stand-in for the Windows IME state (imm32), which cannot be read here: no composition is ever
' reported in progress.

Namespace MarkupTreeLib.BelvoRo.VB

    Public Class ImeClass

        '-----------------------------------------------------------------------
        '   [Sub] New           コンストラクタ
        '-----------------------------------------------------------------------
        Public Sub New()
        End Sub

        '-----------------------------------------------------------------------
        '   [Property] IsConversion     IME 変換中なら True(ここでは常に False)
        '-----------------------------------------------------------------------
        Public ReadOnly Property IsConversion As Boolean
            Get
                Return False
            End Get
        End Property

        '-----------------------------------------------------------------------
        '   [Sub] Dispose       解放
        '-----------------------------------------------------------------------
        Public Sub Dispose()
        End Sub

    End Class

End Namespace
