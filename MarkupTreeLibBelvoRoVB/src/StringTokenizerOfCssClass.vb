''' <summary>
''' Splits CSS source text into tokens on demand: MoveNext calls GetToken, which reads characters
''' through GetChar, and each token is appended to a list that Current reads at TokenIndex. GetChar
''' serves characters pushed back by UnGetChar or UnGetString before reading further into the text.
''' It also tracks line and column and, while StringMemoryFlag is set, copies every consumed
''' character into StringMemory. Identifiers are runs of characters outside the delimiter set built
''' by SetAnyString, while punctuation, quoted strings, comments, at-keywords, spaces and line
''' breaks get their own kinds. Setting Exclusion with ExclusionEndString makes the next GetToken
''' return the raw text up to and including that end string as one token, and an unclosed comment or
''' string throws an exception whose message carries line and column.
''' </summary>
Public Class StringTokenizerOfCssClass
    Private mWordData As DataClass
    ''' <summary>
    ''' Kinds of token GetToken returns; eCRLF stands for CR, LF and CRLF breaks alike, and eEOF
    ''' comes back again on every read past the end.
    ''' </summary>
    Public Enum TokenDef
        eIDENT
        eATKEYWORD
        eSEMICOLON
        eCOLON
        eSTRING
        eCOMMENT
        eCOMMA
        eOTHER
        eSPACE
        eCRLF
        eEOF
        eBRACKET_L
        eBRACKET_R
        eBRACE_L
        eBRACE_R
        ePAREN_L
        ePAREN_R
        eEXCLUSION_STRING
        eGT
        ePLUS
        eTILDE
    End Enum

    ''' <summary>
    ''' One token: Def is its kind and Str its text; SetPosition fills the position fields after the
    ''' token's first character has been consumed, and ExclusionProc leaves them at zero.
    ''' </summary>
    Public Class Token
        Public Def As TokenDef
        Public Str As String = ""
        Public [Type] As String = ""
        Public StartPoint As Integer
        Public LineCount As Integer
        Public ColumnCount As Integer

    End Class

    ''' <summary>
    ''' Every token produced by MoveNext, in order; ClearToken trims its tail.
    ''' </summary>
    Private mTokens As ArrayList
    Private mSt As System.Text.StringBuilder
    Private mIndex As Integer = 0
    ''' <summary>
    ''' -1 means no current token yet; Current indexes mTokens with it.
    ''' </summary>
    Private mTokenIndex As Integer = -1
    ''' <summary>
    ''' Character last read by GetToken; SetTokenOfCr and SetTokenOfLf build their text from it.
    ''' </summary>
    Private mChar As Char
    ''' <summary>
    ''' Characters handed back by UnGetChar; GetChar pops these before reading mSt, so the last
    ''' pushed is read first.
    ''' </summary>
    Private mPushBack As System.Collections.Stack
    ''' <summary>
    ''' Lines count from 1; the column is reset to 0 at each break, so the first character of a line
    ''' is column 1.
    ''' </summary>
    Private mLineCount As Integer = 1
    Private mColumnCount As Integer = 0
    Private mSkipSpace As Boolean = True
    Private mSkipComment As Boolean = True

    ''' <summary>
    ''' Delimiters that end an identifier; only the keys are looked up, by isAny.
    ''' </summary>
    Private mAnyString As New Hashtable
    ''' <summary>
    ''' Lets GetChar count a CRLF pair as one line: an LF right after a CR adds no line.
    ''' </summary>
    Private mPreviousChar As Char
    Private mStringMemory As New System.Text.StringBuilder()
    Private mStringMemoryFlag As Boolean
    Private mExclusion As Boolean = False
    Private mExclusionEndString As String

    Public Property StringMemoryFlag() As Boolean
        Get
            Return Me.mStringMemoryFlag
        End Get
        Set(ByVal value As Boolean)
            Me.mStringMemoryFlag = value
        End Set
    End Property

    Public Property StringMemory() As System.Text.StringBuilder
        Get
            Return Me.mStringMemory
        End Get
        Set(ByVal value As System.Text.StringBuilder)
            Me.mStringMemory = value
        End Set
    End Property


    Public Property Exclusion() As Boolean
        Get
            Return Me.mExclusion
        End Get
        Set(ByVal value As Boolean)
            Me.mExclusion = value
        End Set
    End Property

    Public Property ExclusionEndString() As String
        Get
            Return Me.mExclusionEndString
        End Get
        Set(ByVal value As String)
            Me.mExclusionEndString = value
        End Set
    End Property


    Public Property PushBack() As System.Collections.Stack
        Get
            Return Me.mPushBack
        End Get
        Set(ByVal value As System.Collections.Stack)
            Me.mPushBack = value
        End Set
    End Property

    Public Property WordData() As DataClass
        Get
            Return Me.mWordData
        End Get
        Set(ByVal value As DataClass)
            Me.mWordData = value
        End Set
    End Property

    ''' <summary>
    ''' Valid only after MoveNext has returned True; at -1 the ArrayList indexer throws.
    ''' </summary>
    Public ReadOnly Property [Current]() As Token
        Get
            Return CType(Me.mTokens(Me.mTokenIndex), Token)
        End Get
    End Property


    Public ReadOnly Property LineCount() As Integer
        Get
            Return Me.mLineCount
        End Get
    End Property

    Public Property TokenIndex() As Integer
        Get
            Return Me.mTokenIndex
        End Get
        Set(ByVal value As Integer)
            Me.mTokenIndex = value
        End Set
    End Property


    Public Property SkipSpace() As Boolean
        Get
            Return Me.mSkipSpace
        End Get
        Set(ByVal value As Boolean)
            Me.mSkipSpace = value
        End Set
    End Property

    Public Property SkipComment() As Boolean
        Get
            Return Me.mSkipComment
        End Get
        Set(ByVal value As Boolean)
            Me.mSkipComment = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this moves the read position without changing line or column counts or emptying the
    ''' pushback stack.
    ''' </summary>
    Public Property Index() As Integer
        Get
            Return Me.mIndex
        End Get
        Set(ByVal value As Integer)
            Me.mIndex = value
        End Set
    End Property

    ''' <summary>
    ''' SetAnyString runs once here; a second call would throw, since Hashtable.Add rejects
    ''' duplicate keys.
    ''' </summary>
    Public Sub New(ByVal vText As String)
        SetAnyString()
        Me.mPushBack = New System.Collections.Stack
        Me.mTokens = New ArrayList
        Me.mSt = New System.Text.StringBuilder(vText)
        Me.mIndex = 0
    End Sub

    ''' <summary>
    ''' Installs a new builder instead of clearing the old one, so a builder obtained earlier from
    ''' StringMemory keeps its text.
    ''' </summary>
    Public Sub ClearStringMemory()
        Me.mStringMemory = Nothing
        Me.mStringMemory = New System.Text.StringBuilder
    End Sub

    ''' <summary>
    ''' Returns the next character, preferring pushed-back ones; past the end it returns NullChar on
    ''' every call without moving or counting.
    ''' </summary>
    Private Function GetChar() As Char
        Dim retC As String
        If Me.mPushBack.Count = 0 Then
            If Me.mSt.Length > Me.mIndex Then
                retC = CStr(Me.mSt.Chars(Me.mIndex))
                Me.mIndex += 1
                Me.mColumnCount += 1
                If retC = vbCr Then
                    Me.mLineCount += 1
                    Me.mColumnCount = 0
                End If
                If retC = vbLf And Me.mPreviousChar <> vbCr Then
                    Me.mLineCount += 1
                    Me.mColumnCount = 0
                End If
                Me.mPreviousChar = CType(retC, Char)
                If Me.mStringMemoryFlag Then
                    Me.mStringMemory.Append(retC)
                End If
                Return CType(retC, Char)
            Else
                Me.mPreviousChar = ControlChars.NullChar
                Return ControlChars.NullChar
            End If
        Else
            ' No counting here: a pushed-back character was counted when first read, and UnGetChar
            ' does not roll the counts back.
            retC = CStr(Me.mPushBack.Pop())
            Me.mPreviousChar = CType(retC, Char)
            If Me.mStringMemoryFlag Then
                Me.mStringMemory.Append(retC)
            End If
            Return CType(retC, Char)
        End If
    End Function

    ''' <summary>
    ''' Reads as many characters as vString has and compares them case-insensitively; for vString
    ''' "end", input "EnD" returns "EnD", while input "ex" pushes "ex" back and returns "".
    ''' </summary>
    Private Function GetString(ByVal vString As String) As String
        Dim sb As New System.Text.StringBuilder(vString)
        Dim wChar As Char
        Dim wSb As New System.Text.StringBuilder
        For i As Integer = 0 To sb.Length - 1
            wChar = Me.GetChar
            wSb.Append(wChar)
            If Char.ToUpper(wChar) <> Char.ToUpper(sb.Chars(i)) Then
                Me.UnGetString(wSb.ToString)
                Return ""
            End If
        Next
        Return wSb.ToString
    End Function

    Private Sub UnGetChar(ByVal vChar As Char)
        ' End of input is not pushed, since GetChar yields NullChar there anyway and did not
        ' record it in StringMemory.
        If vChar = ControlChars.NullChar AndAlso Me.mPushBack.Count = 0 AndAlso Me.mIndex >= Me.mSt.Length Then
            Return
        End If
        Me.mPushBack.Push(vChar)
        If Me.mStringMemoryFlag Then
            ' Keeps StringMemory equal to the characters actually consumed, undoing the Append
            ' done by GetChar, so a peek such as isText leaves it unchanged.
            Me.mStringMemory.Remove(Me.mStringMemory.Length - 1, 1)
        End If
    End Sub

    ''' <summary>
    ''' Pushes in reverse so pops come out in the original order: for "ab", b is pushed, then a, and
    ''' a is read first.
    ''' </summary>
    Private Sub UnGetString(ByVal vString As String)
        Dim sb As New System.Text.StringBuilder(vString)
        For i As Integer = sb.Length - 1 To 0 Step -1
            Me.UnGetChar(sb.Chars(i))
        Next
    End Sub

    ''' <summary>
    ''' Makes every line break CRLF; CRLF is collapsed to CR first, otherwise the last step would
    ''' turn it into two breaks: "a\r\nb\nc" becomes "a\rb\rc", then "a\r\nb\r\nc".
    ''' </summary>
    Private Sub ChageNewLine(ByVal vToken As Token)
        vToken.Str = System.Text.RegularExpressions.Regex.Replace(vToken.Str, "\r\n", vbCr)
        vToken.Str = System.Text.RegularExpressions.Regex.Replace(vToken.Str, vbLf, vbCr)
        vToken.Str = System.Text.RegularExpressions.Regex.Replace(vToken.Str, vbCr, vbCrLf)
    End Sub

    ''' <summary>
    ''' Reads one token from the current position; the branch is chosen by the first character after
    ''' any skipped spaces and tabs.
    ''' </summary>
    Private Function GetToken() As Token
        Dim vToken As New Token
        Dim s As New System.Text.StringBuilder
        Dim C1, C2 As Char
        C1 = ""
        C2 = ""
        ' In exclusion mode no normal rules apply until the end string is found.
        If Me.mExclusion Then
            Return Me.ExclusionProc
        End If
        Me.mChar = Me.GetChar
        ' Only spaces and tabs are skipped; line breaks still come back as eCRLF tokens.
        If Me.mSkipSpace Then
            Do While Me.isWhiteSpace(mChar)
                Me.mChar = Me.GetChar
            Loop
        End If

        Me.SetPosition(vToken)

        If Me.mChar = "/" Then
            s.Append(Me.mChar)
            Me.mChar = Me.GetChar
            If Me.mChar = "*" Then
                s.Append(Me.mChar)
                Me.mChar = "x"
                C1 = ControlChars.NullChar
                Do Until (Me.mChar = "/" And C1 = "*") Or Me.mChar = ControlChars.NullChar
                    C1 = Me.mChar
                    Me.mChar = Me.GetChar
                    s.Append(Me.mChar)
                Loop
                If Me.mChar = ControlChars.NullChar Then
                    vToken.Str = s.ToString
                    Throw New System.Exception(Me.GetErrorString("CSSのソース内でコメント(/*)が閉じられていません。", vToken))
                End If
                If Me.mSkipComment = False Then
                    vToken.Def = TokenDef.eCOMMENT
                    vToken.Str = s.ToString
                    Me.ChageNewLine(vToken)
                    Return vToken
                Else
                    ' A skipped comment is followed by reading the next token, recursively for
                    ' consecutive comments.
                    Return GetToken()
                End If
            End If
            ' Not a comment: the character after "/" is kept in the token rather than pushed back,
            ' so "/x" gives eIDENT "/x".
            s.Append(Me.mChar)
            vToken.Def = TokenDef.eIDENT
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = """" Then
            'ダブルクォーテーション文字列
            s.Append(Me.mChar)
            ' The placeholder stops the opening quote itself from ending the loop on the first
            ' test.
            Me.mChar = "x"
            C1 = ControlChars.NullChar
            C2 = ControlChars.NullChar
            ' A quote closes the string unless a backslash precedes it, or it is preceded by two
            ' backslashes; so "a\"b" stays open at \" and "a\\" closes at its last quote.
            Do Until (Me.mChar = """" And C1 <> "\") Or (Me.mChar = """" And C1 = "\" And C2 = "\") Or (Me.mChar = ControlChars.NullChar)
                C2 = C1
                C1 = Me.mChar
                Me.mChar = Me.GetChar
                s.Append(Me.mChar)
            Loop
            If Me.mChar = ControlChars.NullChar Then
                vToken.Str = s.ToString
                Throw New System.Exception(Me.GetErrorString("CSSのソース内で""が閉じられていません。", vToken))
            End If
            vToken.Def = TokenDef.eSTRING
            vToken.Str = s.ToString
            Me.ChageNewLine(vToken)
            Return vToken
        ElseIf Me.mChar = "'" Then
            s.Append(Me.mChar)
            Me.mChar = "x"
            C1 = ControlChars.NullChar
            C2 = ControlChars.NullChar

            Do Until (Me.mChar = "'" And C1 <> "\") Or (Me.mChar = "'" And C1 = "\" And C2 = "\") Or (Me.mChar = ControlChars.NullChar)
                C2 = C1
                C1 = Me.mChar
                Me.mChar = Me.GetChar
                s.Append(Me.mChar)
            Loop
            If Me.mChar = ControlChars.NullChar Then
                vToken.Str = s.ToString
                Throw New System.Exception(Me.GetErrorString("CSSのソース内で'が閉じられていません。", vToken))
            End If
            vToken.Def = TokenDef.eSTRING
            vToken.Str = s.ToString
            Me.ChageNewLine(vToken)
            Return vToken
        ElseIf Me.mChar = "[" Then
            ' Nothing has been read since the earlier SetPosition, so this stores the same values.
            Me.SetPosition(vToken)
            s.Append(Me.mChar)
            vToken.Def = TokenDef.eBRACKET_L
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = "]" Then
            Me.SetPosition(vToken)
            s.Append(Me.mChar)
            vToken.Def = TokenDef.eBRACKET_R
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = "{" Then
            Me.SetPosition(vToken)
            s.Append(Me.mChar)
            vToken.Def = TokenDef.eBRACE_L
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = "}" Then
            Me.SetPosition(vToken)
            s.Append(Me.mChar)
            vToken.Def = TokenDef.eBRACE_R
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = "(" Then
            Me.SetPosition(vToken)
            s.Append(Me.mChar)
            vToken.Def = TokenDef.ePAREN_L
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = ")" Then
            Me.SetPosition(vToken)
            s.Append(Me.mChar)
            vToken.Def = TokenDef.ePAREN_R
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = ";" Then
            Me.SetPosition(vToken)
            s.Append(Me.mChar)
            vToken.Def = TokenDef.eSEMICOLON
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = ":" Then
            Me.SetPosition(vToken)
            s.Append(Me.mChar)
            vToken.Def = TokenDef.eCOLON
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = "," Then
            Me.SetPosition(vToken)
            s.Append(Me.mChar)
            vToken.Def = TokenDef.eCOMMA
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = ">" Then
            Me.SetPosition(vToken)
            s.Append(Me.mChar)
            vToken.Def = TokenDef.eGT
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = "+" Then
            Me.SetPosition(vToken)
            s.Append(Me.mChar)
            vToken.Def = TokenDef.ePLUS
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = "~" Then
            Me.SetPosition(vToken)
            s.Append(Me.mChar)
            vToken.Def = TokenDef.eTILDE
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.isAny(Me.mChar) Then
            Me.SetPosition(vToken)
            Do While Me.isAny(Me.mChar)
                s.Append(Me.mChar)
                Me.mChar = Me.GetChar
            Loop
            ' The delimiter that ended the run is handed back so the next call starts with it:
            ' "color:red" gives "color" and then ":".
            Me.UnGetChar(Me.mChar)
            vToken.Def = TokenDef.eIDENT
            vToken.Str = s.ToString
            Return vToken

        ElseIf Me.mChar = "@" Then
            Me.SetPosition(vToken)
            s.Append(Me.mChar)
            Me.mChar = Me.GetChar
            Do While Me.isAny(Me.mChar)
                s.Append(Me.mChar)
                Me.mChar = Me.GetChar
            Loop
            Me.UnGetChar(Me.mChar)
            vToken.Def = TokenDef.eATKEYWORD
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.isWhiteSpace(Me.mChar) Then
            Me.SetPosition(vToken)
            Do While Me.isWhiteSpace(Me.mChar)
                s.Append(Me.mChar)
                Me.mChar = Me.GetChar
            Loop
            Me.UnGetChar(Me.mChar)
            vToken.Def = TokenDef.eSPACE
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = vbCr Then
            Me.SetTokenOfCr(vToken)
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = vbLf Then
            Me.SetTokenOfLf(vToken)
            vToken.Str = s.ToString
            Return vToken
        ElseIf Me.mChar = ControlChars.NullChar Then
            Me.SetPosition(vToken)
            vToken.Def = TokenDef.eEOF
            vToken.Str = s.ToString
            Return vToken
        Else
            Me.SetPosition(vToken)
            vToken.Def = TokenDef.eOTHER
            vToken.Str = s.ToString
            Return vToken
        End If

    End Function

    ''' <summary>
    ''' Collects raw characters until ExclusionEndString matches at the current position, tried
    ''' before each character is taken; with end string "END" and text "abc end x", the token is
    ''' "abc end" and normal reading resumes at " x".
    ''' </summary>
    Private Function ExclusionProc() As Token
        Dim vToken As New Token
        Dim blnBreak As Boolean = False
        Dim wChar As Char = "x"
        Dim strWork As String
        Dim buffer As System.Text.StringBuilder = New System.Text.StringBuilder
        Do While blnBreak = False And wChar <> ControlChars.NullChar
            ' GetString pushes back a failed partial match, so the loop then advances by exactly
            ' one character.
            strWork = Me.GetString(Me.mExclusionEndString)
            If strWork.Length = Len(Me.mExclusionEndString) Then
                buffer.Append(strWork)
                blnBreak = True
                Me.mExclusion = False
                Me.mSkipSpace = True
            Else
                wChar = Me.GetChar
                buffer.Append(wChar)
            End If
        Loop

        ' Leaves exclusion mode at end of input too, so the next call reports eEOF instead of
        ' looping here.
        If wChar = ControlChars.NullChar Then
            Me.mExclusion = False
        End If
        vToken.Def = TokenDef.eEXCLUSION_STRING
        vToken.Str = buffer.ToString
        Me.ChageNewLine(vToken)
        Return vToken
    End Function

    '変数として認められる文字か
    Private Function isText() As Boolean
        ' Peeks at the next character without consuming it; True unless it is a kanji, an ASCII
        ' letter, "/", "!", "%", "?" or end of input.
        Dim vC As Char
        vC = Me.GetChar()
        Me.UnGetChar(vC)
        If isKanji(vC) Then
            Return False
        End If
        If Me.isAlpha(vC) = True Or vC = "/" Or vC = "!" Or vC = "%" Or vC = "?" Then
            Return False
        End If
        If vC = ControlChars.NullChar Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' A lone CR is reported like CRLF; the character after it is pushed back so it starts the next
    ''' token, while an LF after the CR is consumed here.
    ''' </summary>
    Private Sub SetTokenOfCr(ByRef vToken As StringTokenizerOfCssClass.Token)
        Me.SetPosition(vToken)
        Dim vc As Char = Me.GetChar
        Me.mColumnCount = 0
        If vc = vbLf Then
            vToken.Str = Me.mChar & vc
            vToken.Def = TokenDef.eCRLF
        Else
            vToken.Str = Me.mChar & vbLf
            vToken.Def = TokenDef.eCRLF
            Me.UnGetChar(vc)
        End If

    End Sub
    ''' <summary>
    ''' Reached only for an LF without a preceding CR, since a CRLF pair is consumed by
    ''' SetTokenOfCr.
    ''' </summary>
    Private Sub SetTokenOfLf(ByRef vToken As StringTokenizerOfCssClass.Token)
        Me.mColumnCount = 0
        Me.SetPosition(vToken)
        vToken.Str = vbCr & Me.mChar
        vToken.Def = TokenDef.eCRLF
    End Sub

    ''' <summary>
    ''' Records the read position after the token's first character was consumed, so StartPoint is
    ''' one past that character when it came straight from the text.
    ''' </summary>
    Private Sub SetPosition(ByRef vToken As StringTokenizerOfCssClass.Token)
        With vToken
            .StartPoint = Me.mIndex
            .LineCount = Me.mLineCount
            .ColumnCount = Me.mColumnCount
        End With
    End Sub

    Private Function isWhiteSpace(ByRef vChar As Char) As Boolean
        If vChar = " " Or vChar = vbTab Then
            Return True
        End If
        Return False
    End Function

    Private Function isReturn(ByRef vChar As Char) As Boolean
        If vChar = vbLf Or vChar = vbCr Then
            Return True
        End If
        Return False
    End Function

    '半角アルファベットか
    Private Function isAlpha(ByRef vChar As Char) As Boolean
        Dim r As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[A-Za-z]")
        Return r.Match(vChar).Success
    End Function
    '変数として利用可能な文字か
    Private Function isAny(ByRef vChar As Char) As Boolean
        ' True for any character not in mAnyString, kanji and other non-ASCII characters included.
        If Me.mAnyString.ContainsKey(CStr(vChar)) Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Brackets, braces, parentheses, "@", ":", ";", quotes, ",", "&gt;", CR, LF, NullChar, space
    ''' and tab end an identifier.
    ''' </summary>
    Private Sub SetAnyString()
        With Me.mAnyString
            .Add("[", "")
            .Add("]", "")
            .Add("{", "")
            .Add("}", "")
            .Add("(", "")
            .Add(")", "")
            .Add("@", "")
            .Add(":", "")
            .Add(";", "")
            .Add("""", "")
            .Add("'", "")
            .Add(",", "")
            .Add(">", "")
            .Add(vbCr, "")
            .Add(vbLf, "")
            .Add(vbNullChar, "")
            .Add(" ", "")
            .Add(vbTab, "")
        End With
    End Sub

    ''' <summary>
    ''' Matches printable ASCII from "!" to "~" except "&lt;", "=" and "&gt;".
    ''' </summary>
    Private Function isAscii(ByRef vChar As Char) As Boolean
        Dim r As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[!-;?-~]")
        Return r.Match(vChar).Success

    End Function
    '記号
    Private Function isSign(ByRef vChar As Char) As Boolean
        ' True for ASCII punctuation other than the arithmetic and grouping signs ( ) + - * / and
        ' ".".
        Dim r As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[()+\-*/.]")
        If r.Match(vChar).Success Then Return False
        r = New System.Text.RegularExpressions.Regex("[!-/:-@\[-`{-~]")
        Return r.Match(vChar).Success
    End Function

    Private Function isKanji(ByRef vChar As Char) As Boolean
        Return CommonLibClass.IsKanji(vChar)
    End Function

    Private Function isDigit(ByRef vChar As Char) As Boolean
        Dim r As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[0-9]")
        Return r.Match(vChar).Success
    End Function

    ''' <summary>
    ''' Each call reads one more token from the text and appends it, whatever TokenIndex is, then
    ''' steps the index; it returns True even at end of input, so callers stop on Current.Def =
    ''' eEOF.
    ''' </summary>
    Public Function MoveNext() As Boolean
        Me.mTokens.Add(Me.GetToken())
        If (Me.mTokenIndex < Me.mTokens.Count - 1) Then
            Me.mTokenIndex += 1
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Only rewinds the index: stored tokens remain, and later MoveNext calls still append new
    ''' tokens at the end.
    ''' </summary>
    Public Sub Reset()
        Me.mTokenIndex = -1
    End Sub
    ''' <summary>
    ''' Keeps tokens 0 to vIndex: with five stored, ClearToken(2) removes indexes 3 and 4; neither
    ''' the read position nor TokenIndex changes.
    ''' </summary>
    Public Sub ClearToken(ByVal vIndex As Integer)
        Dim c As Integer = Me.mTokens.Count
        If Me.mTokens.Count > vIndex + 1 Then
            Me.mTokens.RemoveRange(vIndex + 1, c - (vIndex + 1))
        End If

    End Sub

    ''' <summary>
    ''' Cuts the token text to 200 characters and appends the token's line and column to the
    ''' message.
    ''' </summary>
    Private Function GetErrorString(ByVal vMeassage As String, ByRef vToken As StringTokenizerOfCssClass.Token) As String
        Dim str As String
        If vToken.Str.Length > 200 Then
            str = Left(vToken.Str, 200)
        Else
            str = vToken.Str
        End If
        Return "文法エラー:" & vMeassage & "対象:" & str & " 行:" & vToken.LineCount & " 列:" & vToken.ColumnCount
    End Function

End Class
