Imports System.IO
Imports System.Text

''' <summary>
''' Text file reading and writing. Read / ReadToEnd / ReadCsv fill Data; Write / WriteToEnd write
''' Data back. New(vFileName, vAppend, ...) opens a writer for WriteNow / WriteLineNow, closed by
''' CloseWriterHandle or Dispose. Encoding defaults to Shift_JIS, the program's file encoding.
''' Text inside the program uses CR LF; a writer opened with another newline writes that newline
''' in place of every CR LF.
''' </summary>
Public Class FileStreamClass
    Private mData As New ArrayList
    Private mEncoding As Encoding = Encoding.GetEncoding("Shift_JIS")
    Private mNewLine As String = vbCrLf
    Private mWriter As StreamWriter = Nothing

    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    ''' <summary>Read: one line per item. ReadToEnd: the whole text in Data(0). ReadCsv: one String() of fields per row.</summary>
    Public ReadOnly Property Data As ArrayList
        Get
            Return mData
        End Get
    End Property

    Public Property Encoding As Encoding
        Get
            Return mEncoding
        End Get
        Set(value As Encoding)
            mEncoding = value
        End Set
    End Property

    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ(読み込み/バッファ用)
    '-----------------------------------------------------------------------
    Public Sub New()
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ(書き込み用にファイルを開く)
    '       Parameters  vFileName   ファイル名
    '                   vAppend     True なら追記
    '                   vEncoding   エンコーディング(省略時 Shift_JIS)
    '                   vNewLine    改行(省略時 CR LF)
    '-----------------------------------------------------------------------
    Public Sub New(vFileName As String, vAppend As Boolean, Optional vEncoding As Encoding = Nothing, Optional vNewLine As String = Nothing)
        If vEncoding IsNot Nothing Then mEncoding = vEncoding
        If vNewLine IsNot Nothing AndAlso vNewLine <> "" Then mNewLine = vNewLine
        mWriter = New StreamWriter(vFileName, vAppend, mEncoding)
        mWriter.NewLine = mNewLine
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] Read          1 行ずつ Data に読み込む
    '-----------------------------------------------------------------------
    Public Sub Read(vFileName As String)
        mData.Clear()
        Using xReader As New StreamReader(vFileName, mEncoding)
            Dim xLine As String = xReader.ReadLine()
            Do While xLine IsNot Nothing
                mData.Add(xLine)
                xLine = xReader.ReadLine()
            Loop
        End Using
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] ReadToEnd     全体を Data(0) に読み込む
    '-----------------------------------------------------------------------
    Public Sub ReadToEnd(vFileName As String)
        mData.Clear()
        Using xReader As New StreamReader(vFileName, mEncoding)
            mData.Add(xReader.ReadToEnd())
        End Using
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] ReadCsv       CSV を 1 行 1 配列(String())で Data に読み込む
    '       "..." で囲んだ項目はカンマ・改行を含められ、"" は " 1 つ。空行は読み飛ばす
    '-----------------------------------------------------------------------
    Public Sub ReadCsv(vFileName As String)
        Dim xText As String
        mData.Clear()
        Using xReader As New StreamReader(vFileName, mEncoding)
            xText = xReader.ReadToEnd()
        End Using

        Dim xFields As New List(Of String)
        Dim xField As New StringBuilder
        Dim xQuoted As Boolean = False
        Dim i As Integer = 0
        Do While i < xText.Length
            Dim xChar As Char = xText(i)
            If xQuoted Then
                If xChar = """"c Then
                    If i + 1 < xText.Length AndAlso xText(i + 1) = """"c Then
                        xField.Append(""""c)
                        i += 1
                    Else
                        xQuoted = False
                    End If
                Else
                    xField.Append(xChar)
                End If
            ElseIf xChar = """"c Then
                xQuoted = True
            ElseIf xChar = ","c Then
                xFields.Add(xField.ToString)
                xField.Clear()
            ElseIf xChar = vbCr OrElse xChar = vbLf Then
                If xChar = vbCr AndAlso i + 1 < xText.Length AndAlso xText(i + 1) = vbLf Then i += 1
                ' 空行は読み飛ばす
                If xField.Length > 0 OrElse xFields.Count > 0 Then
                    xFields.Add(xField.ToString)
                    mData.Add(xFields.ToArray)
                End If
                xField.Clear()
                xFields.Clear()
            Else
                xField.Append(xChar)
            End If
            i += 1
        Loop
        ' 最終行(改行で終わらない場合)
        If xField.Length > 0 OrElse xFields.Count > 0 Then
            xFields.Add(xField.ToString)
            mData.Add(xFields.ToArray)
        End If
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] Write         Data を 1 項目 1 行で書き込む
    '-----------------------------------------------------------------------
    Public Sub Write(vFileName As String, vAppend As Boolean)
        Using xWriter As New StreamWriter(vFileName, vAppend, mEncoding)
            xWriter.NewLine = mNewLine
            For Each xLine As Object In mData
                xWriter.WriteLine(CStr(xLine))
            Next
        End Using
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] WriteToEnd    Data(0) をそのまま書き込む
    '-----------------------------------------------------------------------
    Public Sub WriteToEnd(vFileName As String, vAppend As Boolean)
        Using xWriter As New StreamWriter(vFileName, vAppend, mEncoding)
            xWriter.Write(CStr(mData(0)))
        End Using
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] WriteNow      開いているファイルに書き込む(CR LF は改行に置き換え)
    '-----------------------------------------------------------------------
    Public Sub WriteNow(vText As String)
        mWriter.Write(ToNewLine(vText))
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] WriteLineNow  開いているファイルに 1 行書き込む
    '-----------------------------------------------------------------------
    Public Sub WriteLineNow(vText As String)
        mWriter.WriteLine(ToNewLine(vText))
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] CloseWriterHandle     書き込みを閉じる
    '-----------------------------------------------------------------------
    Public Sub CloseWriterHandle()
        If mWriter IsNot Nothing Then
            mWriter.Close()
            mWriter = Nothing
        End If
    End Sub

    '-----------------------------------------------------------------------
    '   [Function] GetNewLineType   文字列の改行(最初に現れたもの)
    '       Return      vbCrLf / vbCr / vbLf。改行が無ければ vbCrLf
    '-----------------------------------------------------------------------
    Public Function GetNewLineType(vText As String) As String
        Dim xIndex As Integer = vText.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf})
        If xIndex < 0 Then Return vbCrLf
        If vText(xIndex) = ControlChars.Lf Then Return vbLf
        If xIndex + 1 < vText.Length AndAlso vText(xIndex + 1) = ControlChars.Lf Then Return vbCrLf
        Return vbCr
    End Function

    '-----------------------------------------------------------------------
    '   [Sub] Dispose       解放
    '-----------------------------------------------------------------------
    Public Sub Dispose()
        CloseWriterHandle()
    End Sub

    Private Function ToNewLine(vText As String) As String
        If vText Is Nothing OrElse mNewLine = vbCrLf Then Return vText
        Return vText.Replace(vbCrLf, mNewLine)
    End Function

End Class
