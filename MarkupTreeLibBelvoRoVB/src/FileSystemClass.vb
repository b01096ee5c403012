Imports System.IO

''' <summary>
''' Shared file helpers.
''' </summary>
Public Class FileSystemClass

    '-----------------------------------------------------------------------
    '   [Function] CreateFileName   フォルダに無いファイル名を作る
    '       Parameters  vFileName   元のファイル名
    '                   vFolder     フォルダ
    '       Return      vFileName が無ければそのまま、有れば "名前(n).拡張子"
    '-----------------------------------------------------------------------
    Public Shared Function CreateFileName(vFileName As String, vFolder As String) As String
        ' Each candidate is built from the original vFileName, not from the previous candidate, so
        ' suffixes replace each other instead of stacking; the unsuffixed name is tried first and
        ' returned unchanged if free.
        Dim xName As String = vFileName
        Dim xNo As Integer = 1
        Do While File.Exists(Path.Combine(vFolder, xName))
            ' Example: with report.txt and report(1).txt in the folder, the loop tries report.txt,
            ' then report(1).txt, and returns report(2).txt as a bare name without the folder.
            xName = Path.GetFileNameWithoutExtension(vFileName) & "(" & xNo & ")" & Path.GetExtension(vFileName)
            xNo += 1
        Loop
        Return xName
    End Function

    '-----------------------------------------------------------------------
    '   [Sub] DeleteFile    ファイル削除
    '       Parameters  vFilePath   ファイル
    '                   vRetry      失敗したときのやり直し回数(100ms 間隔)
    '-----------------------------------------------------------------------
    Public Shared Sub DeleteFile(vFilePath As String, Optional vRetry As Integer = 0)
        ' vRetry counts extra tries: 0 gives one attempt, 3 gives four attempts with three 100 ms
        ' pauses between them.
        For i As Integer = 0 To vRetry
            Try
                File.Delete(vFilePath)
                Return
            Catch ex As IOException
                ' Only IOException is retried and the last one is rethrown; any other exception
                ' leaves at once without a retry.
                If i = vRetry Then Throw
                System.Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] MoveFile      ファイル移動
    '-----------------------------------------------------------------------
    Public Shared Sub MoveFile(vFrom As String, vTo As String)
        ' The two-argument File.Move does not overwrite, so it fails when vTo already exists.
        File.Move(vFrom, vTo)
    End Sub

    '-----------------------------------------------------------------------
    '   [Function] GetSpecialFolder 特殊フォルダのパス
    '-----------------------------------------------------------------------
    Public Shared Function GetSpecialFolder(vFolder As Environment.SpecialFolder) As String
        Return Environment.GetFolderPath(vFolder)
    End Function

End Class
