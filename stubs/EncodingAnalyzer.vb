' Stand-in for Sgry.EncodingAnalyzer (third-party encoding detector, not available here).
' BOMs (and BOM-less UTF-16) are read here; other bytes are handed to the NuGet package
' UTF.Unknown, with an EUC-JP byte check when it names no Japanese candidate.
Imports System.IO
Imports System.Text

Namespace Sgry

    ''' <summary>
    ''' Detects the encoding of a file or byte buffer among the ones the program handles:
    ''' Shift_JIS, UTF-8 (with or without BOM), EUC-JP and UTF-16 (BOM, or NULs on one side only).
    ''' Empty and pure ASCII input, and anything else that is not valid EUC-JP, give Shift_JIS,
    ''' the program's default encoding.
    ''' The instances returned are the shared ones the program compares by reference
    ''' (Encoding.Unicode, Encoding.GetEncoding("Shift_JIS") ...). UTF-8 with a BOM gives
    ''' Encoding.UTF8 and without one a UTF8Encoding without preamble, so a writer using the
    ''' result keeps the file's BOM as it was.
    ''' </summary>
    Public Class EncodingAnalyzer

        '-----------------------------------------------------------------------
        '   [Function] Analyze      ファイルのエンコーディング判定
        '       Parameters  vFileName   ファイル名
        '-----------------------------------------------------------------------
        Public Shared Function Analyze(vFileName As String) As Encoding
            Dim xBom As Boolean
            Return Analyze(vFileName, xBom)
        End Function

        '-----------------------------------------------------------------------
        '   [Function] Analyze      ファイルのエンコーディング判定(BOM有無付き)
        '       Parameters  vFileName   ファイル名
        '                   vBom        BOM が有れば True
        '-----------------------------------------------------------------------
        Public Shared Function Analyze(vFileName As String, ByRef vBom As Boolean) As Encoding
            Return Analyze(File.ReadAllBytes(vFileName), vBom)
        End Function

        '-----------------------------------------------------------------------
        '   [Function] Analyze      バイト列のエンコーディング判定
        '       Parameters  vBuffer     バイト列
        '-----------------------------------------------------------------------
        Public Shared Function Analyze(vBuffer As Byte()) As Encoding
            Dim xBom As Boolean
            Return Analyze(vBuffer, xBom)
        End Function

        Private Shared Function Analyze(vBuffer As Byte(), ByRef vBom As Boolean) As Encoding
            vBom = True
            If StartsWith(vBuffer, &HEF, &HBB, &HBF) Then Return Encoding.UTF8
            If StartsWith(vBuffer, &HFF, &HFE) Then Return Encoding.Unicode
            If StartsWith(vBuffer, &HFE, &HFF) Then Return Encoding.BigEndianUnicode
            vBom = False

            ' BOM 無し UTF-16: NUL(ASCII 文字の上位バイト)が片側の位置にだけ有る
            Dim xNulEven As Integer = 0
            Dim xNulOdd As Integer = 0
            For i As Integer = 0 To vBuffer.Length - 1
                If vBuffer(i) = 0 Then
                    If i Mod 2 = 0 Then xNulEven += 1 Else xNulOdd += 1
                End If
            Next
            If xNulOdd > 0 AndAlso xNulEven = 0 Then Return Encoding.Unicode
            If xNulEven > 0 AndAlso xNulOdd = 0 Then Return Encoding.BigEndianUnicode

            ' 7 ビットだけ(空を含む)なら既定の Shift_JIS
            Dim xAscii As Boolean = True
            For Each xByte As Byte In vBuffer
                If xByte >= &H80 Then
                    xAscii = False
                    Exit For
                End If
            Next
            If xAscii Then Return Encoding.GetEncoding("Shift_JIS")

            ' 判定結果の候補を確からしい順に見て、扱えるものを採る
            Dim xResult As UtfUnknown.DetectionResult = UtfUnknown.CharsetDetector.DetectFromBytes(vBuffer)
            For Each xDetail As UtfUnknown.DetectionDetail In xResult.Details
                Select Case xDetail.EncodingName.ToLowerInvariant()
                    Case "utf-8"
                        Return New UTF8Encoding(False)
                    Case "shift_jis", "shift-jis", "cp932", "windows-31j"
                        Return Encoding.GetEncoding("Shift_JIS")
                    Case "euc-jp"
                        Return Encoding.GetEncoding(51932)
                    Case "utf-16le"
                        Return Encoding.Unicode
                    Case "utf-16be"
                        Return Encoding.BigEndianUnicode
                End Select
            Next

            ' 短い文では候補が出ないことがある。EUC-JP として正しいバイト列なら EUC-JP
            ' (Shift_JIS のかな・漢字の先頭バイト 81-9F は EUC-JP では使われない)
            If IsEucJp(vBuffer) Then Return Encoding.GetEncoding(51932)
            Return Encoding.GetEncoding("Shift_JIS")
        End Function

        Private Shared Function IsEucJp(vBuffer As Byte()) As Boolean
            Dim i As Integer = 0
            Do While i < vBuffer.Length
                Dim xByte As Byte = vBuffer(i)
                If xByte < &H80 Then
                    i += 1
                ElseIf xByte = &H8E Then
                    ' 半角カナ
                    If Not InRange(vBuffer, i + 1, &HA1, &HDF) Then Return False
                    i += 2
                ElseIf xByte = &H8F Then
                    ' 補助漢字
                    If Not (InRange(vBuffer, i + 1, &HA1, &HFE) AndAlso InRange(vBuffer, i + 2, &HA1, &HFE)) Then Return False
                    i += 3
                ElseIf xByte >= &HA1 AndAlso xByte <= &HFE Then
                    If Not InRange(vBuffer, i + 1, &HA1, &HFE) Then Return False
                    i += 2
                Else
                    Return False
                End If
            Loop
            Return True
        End Function

        Private Shared Function InRange(vBuffer As Byte(), vIndex As Integer, vLow As Integer, vHigh As Integer) As Boolean
            Return vIndex < vBuffer.Length AndAlso vBuffer(vIndex) >= vLow AndAlso vBuffer(vIndex) <= vHigh
        End Function

        Private Shared Function StartsWith(vBuffer As Byte(), ParamArray vBytes As Integer()) As Boolean
            If vBuffer.Length < vBytes.Length Then Return False
            For i As Integer = 0 To vBytes.Length - 1
                If vBuffer(i) <> vBytes(i) Then Return False
            Next
            Return True
        End Function

    End Class

End Namespace
