''' <summary>
''' Command-line arguments. File holds the file arguments, numbered from "1" in the order given.
''' </summary>
Public Class CommandLineClass
    Private mFile As New DataClass

    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public ReadOnly Property File As DataClass
        Get
            Return mFile
        End Get
    End Property

    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '       Parameters  vArgs   引数
    '                   vFlag   True: vArgs は引数だけ(My.Application.CommandLineArgs)
    '                           False: vArgs(0) はプログラムのパス(Environment.GetCommandLineArgs)
    '-----------------------------------------------------------------------
    Public Sub New(vArgs() As String, vFlag As Boolean)
        Dim xStart As Integer = If(vFlag, 0, 1)
        For i As Integer = xStart To vArgs.Length - 1
            mFile.AddData(vArgs(i))
        Next
    End Sub

End Class
