Imports System.Text.RegularExpressions
Imports System.Text

''' <summary>
''' Htmlを解析する為の関数群。
'''    差分ファイルの作成のために定義された関数群を流用している。
''' </summary>
Public Class StringTokenizerOfHtmlClass

    Private mWordData As DataClass

    ''' <summary>
    ''' 入力文字列
    ''' </summary>
    ''' <remarks></remarks>
    Private mSt As StringBuilder

    ''' <summary>
    ''' Token文字列の配列
    ''' </summary>
    ''' <remarks></remarks>
    Private mTokens As ArrayList

    ''' <summary>
    ''' mSt内の索引
    ''' </summary>
    ''' <remarks></remarks>
    Private mIndex As Integer = 0

    ''' <summary>
    ''' -1 means no current token: MoveNext steps it onto the stored list, Reset puts it back, and
    ''' Current reads the token at this position.
    ''' </summary>
    Private mTokenIndex As Integer = -1

    ''' <summary>
    ''' 現在参照中の文字
    ''' </summary>
    ''' <remarks></remarks>
    Private mChar As Char

    ''' <summary>
    ''' 文字を戻すことによって、戻された文字が返却される。
    ''' </summary>
    ''' <remarks></remarks>
    Private mPushBack As Stack

    ''' <summary>
    ''' 行数
    ''' </summary>
    ''' <remarks></remarks>
    Private mLineCount As Integer = 1

    ''' <summary>
    ''' 桁数
    ''' </summary>
    ''' <remarks></remarks>
    Private mColumnCount As Integer = 0

    ''' <summary>
    ''' 空白をスキップするか否か。
    ''' </summary>
    ''' <remarks></remarks>
    Private mSkipSpace As Boolean = True


#Region "enum"

    ''' <summary>
    ''' Kinds stored in Token.Def. Every line break, whether CR, LF or CR LF in the input, comes
    ''' back as eCRLF with the text CR LF.
    ''' </summary>
    Public Enum TokenDef
        eIDENT = 0              '識別子や語句
        eAMPERSAND              '&
        eSEMICOLON              ';
        eLT                     '<
        eGT                     '>
        eSTRING                 '生の文字列（"又は'でくくられたもの）
        eCOMMENT                'コメント
        eINNER_SCRIPT           'script
        eEXCLAMATION_DEC        'text宣言
        eQUESTION_DEC           'text宣言
        eCONDITIONAL_SEC        'text宣言
        eEQUAL                  '=
        eSLASH                  '/
        eTEXT
        eSCRIPT
        eSTYLE
        eNO_EDIT_TAG            'noedittagの中
        eVIRTUAL_TAG_ST         'virtualtag
        eVIRTUAL_TAG_END        'virtualtag
        eOTHER                  'その他
        eSPACE                  '空白
        eCRLF                   '改行
        eEOF                    'ファイルの終了
    End Enum

#End Region

#Region "token"

    ''' <summary>
    ''' One lexical unit: Def is its kind, Str its text, and StartPoint, LineCount and ColumnCount
    ''' the reader's position copied by SetPosition when the token was started, which GetErrorString
    ''' later reports.
    ''' </summary>
    Public Class Token
        Public Def As TokenDef
        Public Str As String = ""
        Public Type As String = ""
        Public StartPoint As Integer
        Public LineCount As Integer
        Public ColumnCount As Integer

    End Class

#End Region

    ''' <summary>
    ''' Gives out the live push-back stack, so anything pushed onto it from outside is returned by
    ''' GetChar before any further buffer character, last pushed first.
    ''' </summary>
    Public Property PushBack() As Stack
        Get
            Return mPushBack
        End Get
        Set(value As Stack)
            mPushBack = value
        End Set
    End Property

    Public Property WordData() As DataClass
        Get
            Return mWordData
        End Get
        Set(value As DataClass)
            mWordData = value
        End Set
    End Property

    ''' <summary>
    ''' 現在参照中の文字列
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Current() As Token
        Get
            ' mTokenIndex is -1 before the first MoveNext and after Reset, and ArrayList indexing
            ' then throws ArgumentOutOfRangeException, so MoveNext must run first.
            Return DirectCast(mTokens(mTokenIndex), Token)
        End Get
    End Property

    ''' <summary>
    ''' 行数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LineCount() As Integer
        Get
            ' Counts buffer reads, not returned tokens: look-ahead in GetString or in the comment
            ' and here-document scanners can leave it past the line of Current, since pushing
            ' characters back never lowers it.
            Return mLineCount
        End Get
    End Property

    ''' <summary>
    ''' 現在の文字列のTOKEN記号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TokenIndex() As Integer
        Get
            ' Setting this moves Current over tokens already stored without reading input;
            ' MoveNext then returns False only when this index is already at or past the last slot
            ' after it has appended its new token.
            Return mTokenIndex
        End Get
        Set(value As Integer)
            mTokenIndex = value
        End Set
    End Property


    ''' <summary>
    ''' 空白をスキップするか否か。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SkipSpace() As Boolean
        Get
            ' While true, GetToken drops spaces and tabs before tag-level tokens, so eSPACE
            ' appears only after it is set false; ScriptProc and StyleProc set it back to true
            ' when they reach their end tag.
            Return mSkipSpace
        End Get
        Set(value As Boolean)
            mSkipSpace = value
        End Set
    End Property

    ''' <summary>
    ''' 現在script内か否か
    ''' </summary>
    ''' <remarks></remarks>
    Private mInScript As Boolean = False

    ''' <summary>
    ''' 現在script内か否か
    ''' </summary>
    Public Property InScript() As Boolean
        Get
            Return mInScript
        End Get
        Set(value As Boolean)
            ' GetToken reads raw script only while both this and EnableScript are true; ScriptProc
            ' clears it at '</script>' or end of input, and only this setter sets it true.
            mInScript = value
        End Set
    End Property

    ''' <summary>
    ''' 現在style内か否か
    ''' </summary>
    Private mInStyle As Boolean = False

    ''' <summary>
    ''' 現在style内か否か
    ''' </summary>
    Public Property InStyle() As Boolean
        Get
            Return mInStyle
        End Get
        Set(value As Boolean)
            ' GetToken reads raw style text only while both this and EnableStyle are true and
            ' script mode is off; StyleProc clears it at '</style>' or end of input, and only this
            ' setter sets it true.
            mInStyle = value
        End Set
    End Property

    ''' <summary>
    ''' 現在NoEditTag内か否か
    ''' </summary>
    ''' <remarks></remarks>
    Private mInNoEditTag As Boolean = False

    ''' <summary>
    ''' 現在NoEditTag内か否か
    ''' </summary>
    ''' <remarks></remarks>
    Public Property InNoEditTag() As Boolean
        Get
            Return mInNoEditTag
        End Get
        Set(value As Boolean)
            ' While true, OutOfTagProc keeps collected text as it is, apart from the CR LF
            ' rewriting, instead of trimming blanks at line starts and ends and dropping blank
            ' lines.
            mInNoEditTag = value
        End Set
    End Property

    ''' <summary>
    ''' 現在taga要素Text内か否か
    ''' </summary>
    ''' <remarks></remarks>
    Private mOutOfTag As Boolean = True

    ''' <summary>
    ''' 現在taga要素Text内か否か
    ''' </summary>
    ''' <remarks></remarks>
    Public Property OutOfTag() As Boolean
        Get
            Return mOutOfTag
        End Get
        Set(value As Boolean)
            ' True makes GetToken try free text first. OutOfTagProc clears it when a tag starts or
            ' input ends and CommentProc clears it on a virtual-tag opener; reading '>' leaves it
            ' false, so text after a tag is read as text again only once this setter turns it on.
            mOutOfTag = value
        End Set
    End Property

    ''' <summary>
    ''' The current index.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Index() As Integer
        Get
            ' Offset of the next unread buffer character. Setting it moves reading without
            ' clearing the push-back stack or changing the line and column counts.
            Return mIndex
        End Get
        Set(value As Integer)
            mIndex = value
        End Set
    End Property


    Public Sub New(vText As String)
        ' 現在文字列を追加する。
        SetAnyString()
        mPushBack = New Stack
        mTokens = New ArrayList
        mSt = New StringBuilder(vText)
        mIndex = 0
    End Sub

    ''' <summary>
    ''' 次の文字を獲得する
    ''' </summary>
    ''' <returns>文字</returns>
    ''' <remarks></remarks>
    Private Function GetChar() As Char

        ' Serves the push-back stack first, then the buffer; only buffer reads advance mIndex and
        ' the line and column counts, so a character pushed back and read again is counted once.
        ' Past the end of the buffer it returns without advancing, so repeated calls keep giving
        ' the end-of-input value that every caller compares with vbNullChar.
        Dim vRet As Char
        Dim vNextChar As String

        If mPushBack.Count = 0 Then
            If mSt.Length > mIndex Then
                ' 次の文字を取得する
                vNextChar = mSt(mIndex)

                mIndex += 1
                mColumnCount += 1


                ' A CR always starts a new line, while an LF does so only when the character
                ' before it was not a CR, so CR LF counts once: in "a\r\nb" the CR takes the line
                ' from 1 to 2 and the LF leaves it at 2.
                If vNextChar = vbCr Then
                    mLineCount += 1
                    mColumnCount = 0
                End If


                If vNextChar = vbLf And mPreviousChar <> vbCr Then
                    mLineCount += 1
                    mColumnCount = 0
                End If

                mPreviousChar = vNextChar
                vRet = vNextChar
            Else
                ' 終了

                mPreviousChar = ""

                vRet = ""
            End If
        Else
            ' 戻された文字列を返却する
            vNextChar = mPushBack.Pop
            ' Keeping mPreviousChar current on re-reads lets a buffered LF that follows a CR which
            ' was pushed back and read again still count as the second half of CR LF.
            mPreviousChar = vNextChar
            vRet = vNextChar

        End If

        Return vRet
    End Function

    ''' <summary>
    ''' Reads as many characters as vString has and compares them ignoring case; on the first
    ''' mismatch it pushes back everything read, the mismatching character included, and returns an
    ''' empty string, otherwise it returns the characters as they appeared. With input "PHP x",
    ''' GetString("php") returns "PHP"; with "pxy" it reads "px", pushes both back and returns "",
    ''' leaving the input as before. A match is consumed, so callers that only peek push the result
    ''' back.
    ''' </summary>
    Private Function GetString(ByVal vString As String) As String
        Dim vStrBuilder As New StringBuilder(vString)
        Dim vChar As Char
        Dim vIndex As Integer
        Dim vTempString As New StringBuilder

        For vIndex = 0 To vStrBuilder.Length - 1

            vChar = GetChar()
            vTempString.Append(vChar)

            If Char.ToUpper(vChar) = Char.ToUpper(vStrBuilder.Chars(vIndex)) Then
            Else
                UnGetString(vTempString.ToString)
                Return ""
            End If
        Next vIndex
        Return vTempString.ToString
    End Function

    Private Sub UnGetChar(vChar As Char)
        mPushBack.Push(vChar)
    End Sub

    ''' <summary>
    ''' 文字列を次の順序で戻す。
    ''' </summary>
    ''' <param name="vString"></param>
    ''' <remarks></remarks>
    Private Sub UnGetString(ByVal vString As String)
        ' Pushes the characters last to first so the first one pops first: for "ab", 'b' goes on
        ' the stack, then 'a', and GetChar returns 'a' then 'b'. An empty string pushes nothing,
        ' which is why callers can hand a failed GetString result straight back.
        Dim vStrBuilder As New StringBuilder(vString)
        Dim vIndex As Integer

        For vIndex = vStrBuilder.Length - 1 To 0 Step -1
            UnGetChar(vStrBuilder.Chars(vIndex))
        Next vIndex
    End Sub


    ''' <summary>
    ''' 改行を\r\nに変換する
    ''' </summary>
    ''' <param name="vToken"></param>
    ''' <remarks></remarks>
    Private Sub ChageNewLine(ByVal vToken As Token)
        ' Turns CR LF, lone LF and lone CR alike into CR LF in three passes: first CR LF and then
        ' LF become CR, then every CR becomes CR LF, so "a\r\nb\nc\r" goes to "a\rb\rc\r" and then
        ' to "a\r\nb\r\nc\r\n".
        vToken.Str = Regex.Replace(vToken.Str, "\r\n", vbCr)
        vToken.Str = Regex.Replace(vToken.Str, "\n", vbCr)
        vToken.Str = Regex.Replace(vToken.Str, "\r", vbCrLf)

    End Sub

    ''' <summary>
    ''' Tokenを獲得する。
    ''' </summary>
    ''' <returns>トークン</returns>
    ''' <remarks></remarks>
    Private Function GetToken() As Token
        ' Produces one token per call in fixed priority: script body, style body, free text, then
        ' a token chosen by the first character read. Every branch that reads past the token's end
        ' pushes the extra character back, so the next call starts at the next token.
        Dim vToken As Token

        'Scriptの中の文法処理

        If (mEnableScript And mInScript) Then
            ' Script mode wins over style and text modes and needs both EnableScript and InScript.
            vToken = ScriptProc()
            Return vToken
        End If

        'Styleの中の文法処理

        If (mEnableStyle And mInStyle) Then
            ' Style mode needs both EnableStyle and InStyle and is checked only when script mode
            ' is off.
            vToken = StyleProc()
            Return vToken
        End If

        'Text要素の中の語句

        If mOutOfTag Then
            Dim vOutOfTagToken As Token
            vOutOfTagToken = OutOfTagProc()
            ' Text that trims to nothing, such as only spaces before a tag or text cut off at once
            ' by a comment, is dropped here and the call goes on to read the tag-level token.
            If vOutOfTagToken.Str <> "" Then
                Return vOutOfTagToken
            End If
        End If

        ' tokenを生成する。

        vToken = New Token

        ' 現在文字列を生成する。
        Dim vSt As New StringBuilder
        ' 文字列を獲得する
        mChar = GetChar()

        ' if Space bar skip
        If (mSkipSpace) Then
            ' Only spaces and tabs are skipped; CR and LF still become eCRLF tokens.
            Do While (isWhiteSpace(mChar))
                mChar = GetChar()
            Loop
        End If


        ' <
        If mChar = "<" Then

            ' The position is recorded before the characters after '<' are examined.
            SetPosition(vToken)

            ' 文字列を獲得する
            Dim c As Char

            ' c and d look one and two characters past '<' to choose the construct; whichever is
            ' not used is pushed back.
            c = GetChar()

            ' <!
            If (c = "!") Then

                ' 文字列を獲得する
                Dim d As Char

                ' '<!-' goes to CommentProc with the '-' pushed back so CommentProc checks it
                ' again; '<![' goes to ConditionalSectionProc only when EnableConditionalSection
                ' is set; any other '<!' becomes a declaration token when EnableExclamation is
                ' set, and otherwise a bare '<'.
                d = GetChar()
                ' <!-

                If (d = "-") Then

                    ' 一文字返却する。
                    UnGetChar(d)

                    ' コメント処理
                    CommentProc(vToken, vSt)

                    Return vToken

                    ' <![

                ElseIf mEnableConditionalSection AndAlso d = "[" Then

                    ConditionalSectionProc(vToken, vSt)

                    Return vToken

                    ' Others 例: DOCTYPE文字列

                ElseIf mEnableExclamation Then

                    ' 一文字返却する。
                    UnGetChar(d)

                    ' Declaration of Text
                    ExclamationProc(vToken, vSt)

                    Return vToken

                Else
                    ' 一文字返却する。
                    UnGetChar(d)
                End If

                ' <?
            ElseIf mEnableQuestion AndAlso mEnablePhp AndAlso c = "?" Then

                Dim s As String

                ' With both EnableQuestion and EnablePhp set, '<?' followed by 'php' in any letter
                ' case is PHP and anything else is a declaration: '<?php echo 1 ?>' goes to
                ' PhpProc, '<?xml ...?>' to QuestionProc. The matched letters are pushed back so
                ' PhpProc copies them into the token after its '<?'.
                s = GetString("php")

                If s.Length > 0 Then
                    UnGetString(s)

                    ' PHP
                    PhpProc(vToken, vSt)

                    Return vToken

                Else
                    ' s is empty here because GetString has already restored the characters, so
                    ' this push-back adds nothing.
                    UnGetString(s)

                    ' Declaration of Text
                    QuestionProc(vToken, vSt)

                    Return vToken
                End If

            ElseIf mEnableQuestion AndAlso mEnablePhp = False AndAlso c = "?" Then

                ' Declaration of Text
                QuestionProc(vToken, vSt)

                Return vToken

            ElseIf mEnableQuestion = False AndAlso mEnablePhp AndAlso c = "?" Then
                ' PHP
                PhpProc(vToken, vSt)

                Return vToken

                ' <%
            ElseIf mEnableAsp AndAlso c = "%" Then

                ' ASP
                AspProc(vToken, vSt)

                Return vToken

            End If


            ' others
            vSt.Append(mChar)

            ' No construct matched: the token is a plain '<', which is also the result for '<?'
            ' and '<%' when their flags are off. For '<!' with no flag, d was pushed first and c
            ' is pushed now, so they come back in input order.
            vToken.Def = TokenDef.eLT

            UnGetChar(c)

            vToken.Str = vSt.ToString

            Return vToken

            ' "
        ElseIf mChar = """" Then

            ' Quoted value in a tag: the token runs to the matching double quote, or to end of
            ' input if there is none. A '<!-', or a '<?' or '<%' while PHP or ASP is enabled,
            ' inside the quotes is read by the matching scanner and its text joins this same
            ' token.
            SetPosition(vToken)

            vSt.Append(mChar)
            ' 文字を獲得する
            mChar = GetChar()

            ' Each pass appends at least one character; a '<' is first checked for an embedded
            ' construct.
            Do While mChar <> """" And mChar <> vbNullChar
                If mChar = "<" Then

                    Dim c As Char

                    ' 文字列を獲得する
                    c = GetChar()

                    If c = "!" Then
                        Dim d As Char
                        d = GetChar()
                        If (d = "-") Then
                            'コメント
                            UnGetChar(d)
                            CommentProc(vToken, vSt)
                            mChar = GetChar()

                        Else
                            ' '<!' not followed by '-': the two look-ahead characters go back in
                            ' input order and the '<' is kept as plain string text.
                            UnGetChar(d)
                            UnGetChar(c)
                            vSt.Append(mChar)
                            mChar = GetChar()

                        End If

                    ElseIf mEnablePhp AndAlso c = "?" Then
                        PhpProc(vToken, vSt)
                        mChar = GetChar()

                    ElseIf mEnableAsp AndAlso c = "%" Then
                        AspProc(vToken, vSt)
                        mChar = GetChar()

                    Else

                        UnGetChar(c)
                        vSt.Append(mChar)
                        mChar = GetChar()

                    End If


                Else

                    vSt.Append(mChar)
                    mChar = GetChar()

                End If
            Loop

            ' An unterminated string ends at end of input; the end marker is pushed back so the
            ' next call returns eEOF.
            If mChar = vbNullChar Then
                UnGetChar(mChar)
            Else
                vSt.Append(mChar)
            End If

            ' Def and Str are set after the loop because CommentProc, PhpProc and AspProc, called
            ' for nested constructs, overwrite Def and Str of this same token.
            vToken.Def = TokenDef.eSTRING
            vToken.Str = vSt.ToString

            ChageNewLine(vToken)


            Return vToken

            ' '
        ElseIf mChar = "'" Then

            ' Same as the double-quoted case, ended by a single quote instead.
            SetPosition(vToken)

            vSt.Append(mChar)
            ' 文字を獲得する
            mChar = GetChar()

            Do While mChar <> "'" And mChar <> vbNullChar
                If mChar = "<" Then

                    Dim c As Char

                    ' 文字列を獲得する
                    c = GetChar()

                    If c = "!" Then
                        Dim d As Char
                        d = GetChar()
                        If (d = "-") Then
                            'コメント
                            UnGetChar(d)
                            CommentProc(vToken, vSt)
                            mChar = GetChar()

                        Else
                            UnGetChar(d)
                            UnGetChar(c)
                            vSt.Append(mChar)
                            mChar = GetChar()

                        End If
                    ElseIf mEnablePhp AndAlso c = "?" Then
                        PhpProc(vToken, vSt)
                        mChar = GetChar()

                    ElseIf mEnableAsp AndAlso c = "%" Then
                        AspProc(vToken, vSt)
                        mChar = GetChar()

                    Else

                        UnGetChar(c)
                        vSt.Append(mChar)
                        mChar = GetChar()

                    End If


                Else

                    vSt.Append(mChar)
                    mChar = GetChar()

                End If
            Loop

            If mChar = vbNullChar Then
                UnGetChar(mChar)
            Else
                vSt.Append(mChar)
            End If

            vToken.Def = TokenDef.eSTRING
            vToken.Str = vSt.ToString

            ChageNewLine(vToken)
            Return vToken

            ' /
        ElseIf mChar = "/" Then

            ' '/', '=' and '>' are one-character tokens.
            SetPosition(vToken)

            vSt.Append(mChar)
            vToken.Def = TokenDef.eSLASH
            vToken.Str = vSt.ToString
            Return vToken
            ' =
        ElseIf mChar = "=" Then

            SetPosition(vToken)

            vSt.Append(mChar)
            vToken.Def = TokenDef.eEQUAL
            vToken.Str = vSt.ToString
            Return vToken

            ' >
        ElseIf mChar = ">" Then

            SetPosition(vToken)

            vSt.Append(mChar)

            ' Reading '>' does not switch back to text mode; only the OutOfTag setter does that.
            vToken.Def = TokenDef.eGT
            vToken.Str = vSt.ToString
            Return vToken


            ' -

        ElseIf mEnableVirtualTag AndAlso mChar = "-" Then

            ' With virtual tags enabled, '-->' closes a virtual tag opened in CommentProc; the
            ' first '-' has already been read, so GetString needs the next two characters to be
            ' '->'. The token text is '>'.
            Dim s As String

            s = GetString("->")

            If s.Length > 0 Then

                SetPosition(vToken)

                vSt.Append(">")

                vToken.Def = TokenDef.eVIRTUAL_TAG_END
                vToken.Str = vSt.ToString
                Return vToken
            Else

                ' Otherwise the '-' starts an ordinary name; s is empty, so this push-back adds
                ' nothing.
                UnGetString(s)


                SetPosition(vToken)


                Do While isAny(mChar)
                    vSt.Append(mChar)
                    mChar = GetChar()
                Loop
                UnGetChar(mChar)

                vToken.Def = TokenDef.eIDENT
                vToken.Str = vSt.ToString
                Return vToken


            End If


        ElseIf isAny(mChar) Then


            ' A name runs over every character that is not a key of mAnyString, so letters,
            ' digits, '-', '&', ';', the apostrophe and non-ASCII characters all join it:
            ' 'data-x=1' gives 'data-x', then '=', then '1'. The character that stopped it is
            ' pushed back.
            SetPosition(vToken)


            Do While isAny(mChar)
                vSt.Append(mChar)
                mChar = GetChar()
            Loop
            UnGetChar(mChar)

            vToken.Def = TokenDef.eIDENT
            vToken.Str = vSt.ToString
            Return vToken

        ElseIf isWhiteSpace(mChar) Then

            ' Reached only while SkipSpace is false, since otherwise blanks were skipped above.
            SetPosition(vToken)


            Do While isWhiteSpace(mChar)
                vSt.Append(mChar)
                mChar = GetChar()
            Loop
            UnGetChar(mChar)

            vToken.Def = TokenDef.eSPACE
            vToken.Str = vSt.ToString
            Return vToken

        ElseIf mChar = vbCr Then

            ' SetTokenOfCr takes the position itself and consumes a following LF as part of the
            ' same token.
            vToken.Str = vSt.ToString
            SetTokenOfCr(vToken)
            Return vToken

        ElseIf mChar = vbLf Then

            ' A lone LF is reported with the text CR LF.
            vToken.Str = vSt.ToString
            SetTokenOfLf(vToken)

            Return vToken


        ElseIf mChar = vbNullChar Then

            ' End of input gives eEOF with empty text; while no mode is switched on again, later
            ' calls give eEOF as well.
            SetPosition(vToken)

            vToken.Def = TokenDef.eEOF
            vToken.Str = vSt.ToString
            Return vToken

        Else

            SetPosition(vToken)

            vToken.Def = TokenDef.eOTHER
            vToken.Str = vSt.ToString

            ChageNewLine(vToken)

            Return vToken
        End If

    End Function

    ''' <summary>
    ''' Last character handed out by GetChar, read only to tell whether an LF closes a CR LF pair.
    ''' </summary>
    Private mPreviousChar As Char

    ''' <summary>
    ''' Keys are the characters that end a name; see SetAnyString and isAny.
    ''' </summary>
    Private mAnyString As Hashtable = New Hashtable

    ''' <summary>
    ''' Collects free text up to the next markup and returns it as one eTEXT token, leaving the
    ''' markup unread. It stops before '&lt;!--', before '&lt;%' when ASP is enabled and before
    ''' '&lt;?' when PHP is enabled, keeping text mode on so text after that construct is still read
    ''' as text; it also stops before a '&lt;' that isText judges to start a tag, and there it turns
    ''' text mode off. A '&lt;' that is not a tag start, as in 'a &lt; b', stays in the text.
    ''' </summary>
    Private Function OutOfTagProc() As Token

        Dim vOutOfTagToken As New Token
        Dim vEndFlag As Boolean = False
        Dim c As Char = "x"
        Dim vSt As New StringBuilder

        ' Position is taken before reading, so the token records where the text begins.
        SetPosition(vOutOfTagToken)

        ' 改行以外
        Do While Not ((vEndFlag) Or c = vbNullChar)

            Dim s As String

            ' Each pass tests for the stop sequences before reading one character; a failed
            ' GetString has already restored what it read, and a match is pushed back so GetToken
            ' reads it from its '<'.
            s = GetString("<!--")
            If s.Length > 0 Then
                UnGetString(s)
                Exit Do
            End If

            If mEnableAsp Then
                s = GetString("<%")
                If s.Length > 0 Then
                    UnGetString(s)
                    Exit Do
                End If
            End If

            If EnablePhp Then
                s = GetString("<?")
                If s.Length > 0 Then
                    UnGetString(s)
                    Exit Do
                End If
            End If

            c = GetChar()

            ' isText looks at the character after '<' without consuming it.
            If c = "<" Then

                ' Textの中

                If (isText() = True) Then
                    vSt.Append(c)
                Else
                    UnGetChar(c)
                    vEndFlag = True
                    mOutOfTag = False
                End If

            ElseIf c = vbNullChar Then

            Else

                vSt.Append(c)

            End If
        Loop

        ' At end of input text mode ends, so the next call reaches the eEOF branch.
        If c = vbNullChar Then
            mOutOfTag = False
        End If


        vOutOfTagToken.Str = vSt.ToString
        vOutOfTagToken.Def = TokenDef.eTEXT
        ChageNewLine(vOutOfTagToken)

        ' Outside a no-edit section, a CR LF at the start of a line is removed and blanks (space,
        ' ideographic space, tab) are stripped at line starts and before each line break or the
        ' end, in that order: "a\r\n\r\n  b  " becomes "a\r\n  b  ", then "a\r\nb  ", then
        ' "a\r\nb".
        If (Not mInNoEditTag) Then

            ' 行頭と行末のスペースを削除する。
            vOutOfTagToken.Str = System.Text.RegularExpressions.Regex.Replace(vOutOfTagToken.Str, "^\r\n", "", RegexOptions.Multiline)
            vOutOfTagToken.Str = System.Text.RegularExpressions.Regex.Replace(vOutOfTagToken.Str, "^[ 　\t]+", "", RegexOptions.Multiline)
            vOutOfTagToken.Str = System.Text.RegularExpressions.Regex.Replace(vOutOfTagToken.Str, "[ 　\t]+(?=\r?\n|$)", "")
        Else
            'NoEditTagプロシージャの中である場合
        End If

        Return vOutOfTagToken

    End Function

    ''' <summary>
    ''' Peeks one character and pushes it back. '&lt;' followed by a kanji, an ASCII letter or
    ''' digit, '/', '!', '%', '?' or end of input starts a tag (False); anything else, such as a
    ''' space or '=', leaves the '&lt;' as text (True), so 'x&lt;5' is a tag start and 'x &lt; 5' is
    ''' not.
    ''' </summary>
    Private Function isText() As Boolean

        Dim c As Char

        ' 文字列を獲得する
        c = GetChar()

        ' 再度
        UnGetChar(c)

        If isKanji(c) Then
            Return False
        ElseIf isAlpha(c) Or _
       c = "/" Or c = "!" Or c = "%" Or c = "?" _
       Or isDigit(c) Then
            Return False
        ElseIf c = vbNullChar Then
            Return False
        Else
            Return True
        End If

    End Function


    ''' <summary>
    ''' ASPを処理する。
    ''' </summary>
    ''' <param name="vToken"></param>
    ''' <param name="vSt"></param>
    ''' <remarks></remarks>
    Private Sub AspProc(ByVal vToken As Token, ByVal vSt As StringBuilder)

        ' Called with '<%' already consumed; appends '<%' and copies raw characters until '%>'
        ' follows, giving one eINNER_SCRIPT token. Double-quoted strings are copied whole so a
        ' '%>' inside them does not end the block, and an apostrophe copies the rest of the line.
        ' If input ends before '%>' the token simply ends there; only an unclosed string throws.
        Dim vEndFlag As Boolean = False
        Dim vBeforeBeforeChar As Char = ""
        Dim vBeforeChar As Char = ""

        vSt.Append("<%")

        Do While Not ((vEndFlag) Or mChar = vbNullChar)

            mChar = GetChar()

            ' Copies up to and including the next double quote; reaching end of input first raises
            ' a syntax error carrying the text read so far.
            If mChar = """" Then

                vSt.Append(mChar)
                mChar = "x"
                ' 前文字
                vBeforeChar = ""
                ' 更に前文字
                vBeforeBeforeChar = ""
                'スクリプトの中の命令見出しコメント発見
                Do While Not ((mChar = """" And vBeforeChar <> """") _
                              Or (mChar = """" And vBeforeChar = """" _
                                    And vBeforeBeforeChar = """") _
                                Or (mChar = vbNullChar))
                    vBeforeBeforeChar = vBeforeChar
                    vBeforeChar = mChar
                    mChar = GetChar()
                    vSt.Append(mChar)
                Loop
                If mChar = vbNullChar Then
                    vToken.Str = vSt.ToString
                    Throw New Exception _
                            (GetErrorString("ASPのソース内で""が閉じられていません。", vToken))
                End If

            ElseIf mChar = "'" Then

                ' An apostrophe starts a line comment, copied up to and including the next CR or
                ' LF, so a '%>' on that line does not end the block.
                vSt.Append(mChar)
                Do While Not ((mChar = vbCr) Or (mChar = vbLf) _
                            Or (mChar = vbNullChar))
                    mChar = GetChar()
                    vSt.Append(mChar)
                Loop

            Else

                ' Pushes the character back and tests for '%>' at its position; on a miss it reads
                ' that one character again and appends it.
                UnGetChar(mChar)

                ' 文字列を獲得する
                Dim s1 As String

                s1 = GetString("%>")

                If s1.ToUpper = "%>" Then
                    vSt.Append(s1)
                    vEndFlag = True
                Else
                    mChar = GetChar()
                    'スクリプトの中なのでそのまま追加
                    vSt.Append(mChar)
                End If

            End If
        Loop

        vToken.Def = TokenDef.eINNER_SCRIPT
        vToken.Str = vSt.ToString
        ChageNewLine(vToken)
    End Sub

    ''' <summary>
    ''' コメント処理
    ''' </summary>
    ''' <param name="vToken"></param>
    ''' <param name="vSt"></param>
    ''' <remarks></remarks>
    Private Sub CommentProc(ByVal vToken As Token, ByVal vSt As StringBuilder)

        ' Called after '<!' with the following '-' pushed back. '<!--' yields an eCOMMENT token
        ' running to and including the first '-->', or to end of input; '<!-' without a second '-'
        ' yields a bare '<'. With virtual tags enabled, '<!--', optional spaces or tabs and the
        ' VirtualTagStr marker instead give eVIRTUAL_TAG_ST and end text mode, so the text after
        ' the marker is tokenized like a tag up to the '-->' that GetToken reports as
        ' eVIRTUAL_TAG_END.
        Dim c As Char

        ' 文字列を獲得する
        c = GetChar()

        If c = "-" Then
            Dim d As Char
            d = GetChar()
            If (d = "-") Then
                ' <!--
                If mEnableVirtualTag Then
                    Dim xSpace As String = ""
                    ' Spaces and tabs after '<!--' are read and kept in xSpace so they can be
                    ' restored if no marker follows.
                    Do
                        c = GetChar()
                        If isWhiteSpace(c) Then xSpace &= c
                    Loop While isWhiteSpace(c)

                    UnGetChar(c)

                    Dim xMark As String = GetString(mVirtualTagStr)
                    If xMark = mVirtualTagStr Then
                        ' The token text is '<' alone; the whitespace and marker are consumed and
                        ' belong to no token.
                        vToken.Def = TokenDef.eVIRTUAL_TAG_ST
                        vToken.Str = "<"
                        ChageNewLine(vToken)
                        mOutOfTag = False
                        Return
                    End If
                    ' Not a virtual tag: the white space after "<!--", and the marker read in
                    ' another case, stay in the comment.
                    UnGetString(xMark)
                    ' xMark is pushed before xSpace, so the whitespace comes back out first and
                    ' the comment keeps its original order.
                    UnGetString(xSpace)
                End If

                vSt.Append("<!--")

                Dim c1, c2 As Char

                ' A three-character window mChar, c1, c2 slides one character per step until it
                ' holds '-->', appending each character that leaves it. For '<!--a-->' the window
                ' starts as 'a--', appends 'a', then holds '-->' and stops, giving '<!--a-->'.
                mChar = GetChar()
                c1 = GetChar()
                c2 = GetChar()

                Do While Not ((mChar = "-" And c1 = "-" And c2 = ">") _
                              Or (mChar = vbNullChar))
                    vSt.Append(mChar)
                    mChar = c1
                    c1 = c2
                    c2 = GetChar()
                Loop
                ' Unterminated comment: the end marker is pushed back so the next call returns
                ' eEOF.
                If (mChar = vbNullChar) Then
                    UnGetChar(mChar)
                Else
                    vSt.Append(mChar)
                    vSt.Append(c1)
                    vSt.Append(c2)
                End If

                vToken.Def = TokenDef.eCOMMENT
                vToken.Str = vSt.ToString
            Else
                ' '<!-' not followed by '-': a bare '<' token; d, c and '!' are pushed in that
                ' order so they are read again as '!', '-', d.
                vSt.Append(mChar)
                vToken.Def = TokenDef.eLT
                UnGetChar(d)
                UnGetChar(c)
                UnGetChar("!")
                vToken.Str = vSt.ToString

            End If
        Else
            vSt.Append(mChar)
            vToken.Def = TokenDef.eLT
            UnGetChar(c)
            UnGetChar("!")
            vToken.Str = vSt.ToString

        End If

        ChageNewLine(vToken)


    End Sub


    ''' <summary>
    ''' !
    ''' </summary>
    ''' <param name="vToken"></param>
    ''' <param name="vSt"></param>
    ''' <remarks></remarks>
    Private Sub ExclamationProc(ByVal vToken As Token, ByVal vSt As StringBuilder)

        ' '<!' has been consumed; copies up to and including the first '>' with no regard to
        ' quotes, so '<!DOCTYPE html>' is one eEXCLAMATION_DEC token. At end of input the end
        ' marker is pushed back for the next call.
        vSt.Append("<!")

        mChar = GetChar()

        Do While Not ((mChar = ">") Or (mChar = vbNullChar))
            vSt.Append(mChar)

            mChar = GetChar()

        Loop
        If (mChar = vbNullChar) Then
            UnGetChar(mChar)
        Else
            vSt.Append(mChar)
        End If

        vToken.Def = TokenDef.eEXCLAMATION_DEC
        vToken.Str = vSt.ToString
        ChageNewLine(vToken)

    End Sub

    ''' <summary>
    ''' ?処理
    ''' </summary>
    ''' <param name="vToken"></param>
    ''' <param name="vSt"></param>
    ''' <remarks></remarks>
    Private Sub QuestionProc(ByVal vToken As Token, ByVal vSt As StringBuilder)

        ' '<?' has been consumed; a two-character window runs until it holds '?>', so '<?xml
        ' version="1.0"?>' becomes one eQUESTION_DEC token including the '?>'.
        vSt.Append("<?")

        Dim c1 As Char

        mChar = GetChar()
        c1 = GetChar()

        Do While Not ((mChar = "?" And c1 = ">") _
                      Or (mChar = vbNullChar))
            vSt.Append(mChar)
            mChar = c1
            c1 = GetChar()
        Loop

        If (mChar = vbNullChar) Then
            UnGetChar(mChar)
        Else
            vSt.Append(mChar)
            vSt.Append(c1)
        End If

        vToken.Def = TokenDef.eQUESTION_DEC
        vToken.Str = vSt.ToString
        ChageNewLine(vToken)

    End Sub

    ''' <summary>
    ''' <![conditional_section処理 
    ''' </summary>
    ''' <param name="vToken"></param>
    ''' <param name="vSt"></param>
    ''' <remarks></remarks>
    Private Sub ConditionalSectionProc(ByVal vToken As Token, ByVal vSt As StringBuilder)

        ' '<!' has been read and '[' consumed; a three-character window ends at ']]>', so
        ' '<![CDATA[a>b]]>' is one eCONDITIONAL_SEC token even though it contains '>'.
        vSt.Append("<![")

        Dim c1, c2 As Char

        mChar = GetChar()
        c1 = GetChar()
        c2 = GetChar()


        Do While Not ((mChar = "]" And c1 = "]" And c2 = ">") _
                      Or (mChar = vbNullChar))
            vSt.Append(mChar)
            mChar = c1
            c1 = c2
            c2 = GetChar()
        Loop
        If (mChar = vbNullChar) Then
            UnGetChar(mChar)
        Else
            vSt.Append(mChar)
            vSt.Append(c1)
            vSt.Append(c2)
        End If

        vToken.Def = TokenDef.eCONDITIONAL_SEC
        vToken.Str = vSt.ToString
        ChageNewLine(vToken)

    End Sub

    ''' <summary>
    ''' PHPを処理する。
    ''' </summary>
    ''' <param name="vToken"></param>
    ''' <param name="vSt"></param>
    ''' <remarks></remarks>
    Private Sub PhpProc(ByVal vToken As Token, ByVal vSt As StringBuilder)

        Dim vEndFlag As Boolean = False
        Dim vBeforeBeforeChar As Char = ""
        Dim vBeforeChar As Char = ""

        vSt.Append("<?")

        Do While Not ((vEndFlag) Or mChar = vbNullChar)

            mChar = GetChar()

            ' A double quote ends the string unless the previous character is a backslash that is
            ' not itself preceded by one: in "a\"b" the escaped quote is copied and the final one
            ' closes; in "a\\" the quote after two backslashes closes.
            If mChar = """" Then

                vSt.Append(mChar)
                mChar = "x"
                ' 前文字
                vBeforeChar = ""
                ' 更に前文字
                vBeforeBeforeChar = ""
                'スクリプトの中の命令見出しコメント発見
                Do While Not ((mChar = """" And vBeforeChar <> "\") _
                              Or (mChar = """" And vBeforeChar = "\" _
                                    And vBeforeBeforeChar = "\") _
                                Or (mChar = vbNullChar))
                    vBeforeBeforeChar = vBeforeChar
                    vBeforeChar = mChar
                    mChar = GetChar()
                    vSt.Append(mChar)
                Loop
                If mChar = vbNullChar Then
                    vToken.Str = vSt.ToString
                    Throw New Exception _
                            (GetErrorString("PHPのソース内で""が閉じられていません。", vToken))
                End If

            ElseIf mChar = "'" Then

                ' Single-quoted strings follow the same backslash rule.
                vSt.Append(mChar)
                mChar = "x"
                ' 前文字
                vBeforeChar = ""
                ' 更に前文字
                vBeforeBeforeChar = ""
                'スクリプトの中の命令見出しコメント発見
                Do While Not ((mChar = "'" And vBeforeChar <> "\") _
                              Or (mChar = "'" And vBeforeChar = "\" _
                                    And vBeforeBeforeChar = "\") _
                                Or (mChar = vbNullChar))
                    vBeforeBeforeChar = vBeforeChar
                    vBeforeChar = mChar
                    mChar = GetChar()
                    vSt.Append(mChar)
                Loop

                If mChar = vbNullChar Then
                    vToken.Str = vSt.ToString
                    Throw New Exception _
                            (GetErrorString("PHPのソース内で'が閉じられていません。", vToken))
                End If


            ElseIf mChar = "/" Then
                vSt.Append(mChar)
                mChar = GetChar()

                If mChar = "*" Then
                    vSt.Append(mChar)
                    mChar = "x"
                    ' 前文字
                    vBeforeChar = ""
                    'スクリプトの中のコメント発見
                    Do While Not ((mChar = "/" And vBeforeChar = "*") Or (mChar = vbNullChar))
                        vBeforeChar = mChar
                        mChar = GetChar()
                        vSt.Append(mChar)
                    Loop

                    If mChar = vbNullChar Then
                        vToken.Str = vSt.ToString
                        Throw New Exception _
                                (GetErrorString("PHPのソース内でコメント(/*)が閉じられていません。", vToken))
                    End If

                ElseIf mChar = "/" Then

                    vSt.Append(mChar)
                    Do While Not ((mChar = vbCr) Or (mChar = vbLf) Or (mChar = vbNullChar))
                        mChar = GetChar()
                        vSt.Append(mChar)
                    Loop

                Else
                    ' /
                    vSt.Append(mChar)
                End If

            ElseIf mChar = "#" Then
                'コメント
                vSt.Append(mChar)
                ' '#' copies the rest of the line, its CR or LF included.
                Do While Not ((mChar = vbCr) Or (mChar = vbLf) Or (mChar = vbNullChar))
                    mChar = GetChar()
                    vSt.Append(mChar)
                Loop
            ElseIf mChar = "<" Then
                '<<<EOT ~ EOT;の処理
                UnGetChar(mChar)

                Dim vText As String
                ' '<<<' starts a here document; for any other '<' GetString has restored the input
                ' and the '<' is copied alone.
                vText = GetString("<<<")

                If vText.ToUpper = "<<<" Then
                    vSt.Append(vText)

                    mChar = GetChar()
                    ' Blanks between '<<<' and the identifier are copied; the identifier is the
                    ' rest of the line, and an empty one throws.
                    Do Until (mChar <> " " And mChar <> vbTab) Or mChar = vbNullChar
                        vSt.Append(mChar)
                        mChar = GetChar()
                    Loop

                    Dim vEndString As String = ""
                    Do While mChar <> vbCr And mChar <> vbLf And mChar <> vbNullChar
                        vEndString = vEndString & mChar
                        mChar = GetChar()
                    Loop

                    If vEndString = "" Then
                        vToken.Str = vSt.ToString
                        Throw New Exception _
                                (GetErrorString("PHPのソース内でhere documentのID空文字です。", vToken))
                    End If

                    vSt.Append(vEndString)

                    ' The line break after the identifier is copied: the CR, and the LF too when
                    ' one follows.
                    vSt.Append(mChar)
                    mChar = GetChar()
                    If mChar = vbLf Then
                        vSt.Append(mChar)
                    Else
                        UnGetChar(mChar)
                    End If

                    ' The patterns capture the identifier without surrounding double or single
                    ' quotes, covering "EOT" and the now-document form 'EOT'.
                    vEndString = CommonLibClass.GetStringWithRegEx(vEndString, "^""*([^""]+)""*$", RegexOptions.None)
                    vEndString = CommonLibClass.GetStringWithRegEx(vEndString, "^'*([^']+)'*$", RegexOptions.None)
                    ' Tests for the terminator right at the start of the body, so an empty
                    ' document can close at once.
                    vText = GetString(vEndString)
                    If vText <> "" Then
                        vSt.Append(vText)
                    End If

                    ' The loop copies one character at a time and tests for the identifier after
                    ' each; it ends when the character just copied is CR or LF, the identifier
                    ' matched right after it, and the next character is CR, LF or ';'. For
                    ' '<<<EOT', 'hi', 'EOT;' on three lines, the match comes after the LF ending
                    ' 'hi', with ';' next.
                    Dim vLastChar As String = GetChar()
                    UnGetChar(vLastChar)

                    ' nowdocの場合 <<<'EOT' ~ EOTの終端部分の処理　文法チェックのみのため条件を緩くする
                    Do Until ((mChar = vbCr Or mChar = vbLf) And (vLastChar = vbCr Or vLastChar = vbLf Or vLastChar = ";") And vEndString = vText) Or mChar = vbNullChar
                        mChar = GetChar()
                        vSt.Append(mChar)
                        vText = GetString(vEndString)
                        If vText <> "" Then
                            vSt.Append(vText)
                        End If
                        vLastChar = GetChar()
                        UnGetChar(vLastChar)
                    Loop

                    If mChar = vbNullChar Then
                        vToken.Str = vSt.ToString
                        Throw New Exception _
                                (GetErrorString("PHPのソース内でhere document又はNowdocが閉じられていません。", vToken))
                    End If
                Else
                    mChar = GetChar()
                    vSt.Append(mChar)
                End If

            Else
                UnGetChar(mChar)

                ' 文字列を獲得する
                Dim s1 As String

                ' Same look-ahead for '?>' as in AspProc: on a miss the character is read again
                ' and appended.
                s1 = GetString("?>")

                If s1.ToUpper = "?>" Then
                    vSt.Append(s1)
                    vEndFlag = True
                Else
                    mChar = GetChar()
                    'スクリプトの中なのでそのまま追加
                    vSt.Append(mChar)
                End If
            End If
        Loop

        vToken.Def = TokenDef.eINNER_SCRIPT
        vToken.Str = vSt.ToString
        ChageNewLine(vToken)
    End Sub

    ''' <summary>
    ''' Script処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ScriptProc() As Token

        Dim vToken As New Token
        Dim vEndFlag As Boolean = False
        Dim c As Char = "x"
        Dim s1 As String
        Dim vBeforeChar As Char = vbNullChar
        Dim vBeforeBeforeChar As Char = vbNullChar
        Dim vSt As New StringBuilder

        Do While Not ((vEndFlag) Or (c = vbNullChar))
            c = GetChar()

            If c = """" Then
                vSt.Append(c)

                c = "x"
                ' 前文字
                vBeforeChar = vbNullChar
                ' 更に前文字
                vBeforeBeforeChar = vbNullChar
                'スクリプトの中の命令見出しコメント発見
                Do While Not ((c = """" And vBeforeChar <> "\") _
                              Or (c = """" And vBeforeChar = "\" _
                                    And vBeforeBeforeChar = "\") _
                                Or (c = vbNullChar))
                    vBeforeBeforeChar = vBeforeChar
                    vBeforeChar = c
                    c = GetChar()
                    vSt.Append(c)
                Loop
                If c = vbNullChar Then
                    Throw New Exception _
                            (GetErrorString("script内でコメント""が閉じられていません。", vToken))
                End If

            ElseIf c = "'" Then

                vSt.Append(c)

                c = "x"
                ' 前文字
                vBeforeChar = vbNullChar
                ' 更に前文字
                vBeforeBeforeChar = vbNullChar
                'スクリプトの中の命令見出しコメント発見
                Do While Not ((c = "'" And vBeforeChar <> "\") _
                              Or (c = "'" And vBeforeChar = "\" _
                                    And vBeforeBeforeChar = "\") _
                                Or (c = vbNullChar))
                    vBeforeBeforeChar = vBeforeChar
                    vBeforeChar = c
                    c = GetChar()
                    vSt.Append(c)
                Loop

                If c = vbNullChar Then
                    Throw New Exception _
                            (GetErrorString("script内でコメント'が閉じられていません。", vToken))
                End If


            ElseIf c = "/" Then
                'コメント？
                vSt.Append(c)
                c = GetChar()

                If c = "*" Then
                    vSt.Append(c)
                    c = "x"
                    ' 前文字
                    vBeforeChar = vbNullChar
                    'スクリプトの中のコメント発見
                    Do While Not ((c = "/" And vBeforeChar = "*") _
                                  Or (c = vbNullChar))
                        vBeforeChar = c
                        c = GetChar()
                        vSt.Append(c)
                    Loop

                    If c = vbNullChar Then
                        Throw New Exception _
                                (GetErrorString("script内でコメント(/*)が閉じられていません。", vToken))
                    End If
                ElseIf c = "/" Then
                    vSt.Append(c)
                    Do While Not ((c = vbCr) Or (c = vbLf) Or (c = vbNullChar))
                        ' '//' comment: copies to the end of the line, testing for '</script>'
                        ' before each character so '// x</script>' still ends the body there.
                        s1 = GetString("</SCRIPT>")
                        If s1.ToUpper = "</SCRIPT>" Then
                            UnGetString(s1)
                            vEndFlag = True
                            mInScript = False
                            mSkipSpace = True
                            Exit Do
                        End If
                        c = GetChar()
                        vSt.Append(c)
                    Loop
                Else
                    ' /
                    vSt.Append(c)
                End If

                ' A comment cut off by end of input also leaves script mode.
                If c = vbNullChar Then
                    mInScript = False
                End If

            Else
                ' 次を見る
                UnGetChar(c)

                ' 文字列を獲得する


                s1 = GetString("</SCRIPT>")

                ' Pushed back whole, so the following calls return '<', '/', 'script' and '>' as
                ' tag tokens.
                If s1.ToUpper = "</SCRIPT>" Then
                    UnGetString(s1)
                    vEndFlag = True
                    mInScript = False
                    mSkipSpace = True
                Else
                    c = GetChar()
                    'スクリプトの中なのでそのまま追加
                    vSt.Append(c)
                End If
            End If
        Loop
        If c = vbNullChar Then
            mInScript = False
        End If

        vToken.Def = TokenDef.eSCRIPT

        vToken.Str = vSt.ToString
        ChageNewLine(vToken)

        Return vToken
    End Function

    ''' <summary>
    ''' Style処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function StyleProc() As Token

        ' Same scheme as ScriptProc for a style body ended by '</style>', building the text
        ' directly in vToken.Str. There is no '//' comment case here, so '//' is copied as
        ' ordinary text.
        Dim vToken As New Token
        Dim vEndFlag As Boolean = False
        Dim c As Char = "x"
        Dim s1 As String
        Dim vBeforeChar As Char = vbNullChar
        Dim vBeforeBeforeChar As Char = vbNullChar

        Do While Not ((vEndFlag) Or (c = vbNullChar))
            c = GetChar()

            If c = """" Then
                vToken.Str &= c
                c = "x"
                ' 前文字
                vBeforeChar = vbNullChar
                ' 更に前文字
                vBeforeBeforeChar = vbNullChar
                'スクリプトの中の命令見出しコメント発見
                Do While Not ((c = """" And vBeforeChar <> "\") _
                              Or (c = """" And vBeforeChar = "\" _
                                    And vBeforeBeforeChar = "\") _
                                Or (c = vbNullChar))
                    vBeforeBeforeChar = vBeforeChar
                    vBeforeChar = c
                    c = GetChar()
                    vToken.Str &= c
                Loop
                If c = vbNullChar Then
                    Throw New Exception _
                            (GetErrorString("script内でコメント""が閉じられていません。", vToken))
                End If

            ElseIf c = "'" Then

                vToken.Str &= c
                c = "x"
                ' 前文字
                vBeforeChar = vbNullChar
                ' 更に前文字
                vBeforeBeforeChar = vbNullChar
                'スクリプトの中の命令見出しコメント発見
                Do While Not ((c = "'" And vBeforeChar <> "\") _
                              Or (c = "'" And vBeforeChar = "\" _
                                    And vBeforeBeforeChar = "\") _
                                Or (c = vbNullChar))
                    vBeforeBeforeChar = vBeforeChar
                    vBeforeChar = c
                    c = GetChar()
                    vToken.Str &= c
                Loop

                If c = vbNullChar Then
                    Throw New Exception _
                            (GetErrorString("script内でコメント'が閉じられていません。", vToken))
                End If


            ElseIf c = "/" Then
                'コメント？
                vToken.Str &= c
                c = GetChar()

                If c = "*" Then
                    vToken.Str &= c
                    c = "x"
                    ' 前文字
                    vBeforeChar = vbNullChar
                    'スクリプトの中のコメント発見
                    Do While Not ((c = "/" And vBeforeChar = "*") _
                                  Or (c = vbNullChar))
                        vBeforeChar = c
                        c = GetChar()
                        vToken.Str &= c
                    Loop

                    If c = vbNullChar Then
                        Throw New Exception _
                                (GetErrorString("style内でコメント(/*)が閉じられていません。", vToken))
                    End If

                Else
                    ' /
                    vToken.Str &= c
                End If
                If c = vbNullChar Then
                    mInStyle = False
                End If

            Else
                ' 次を見る
                UnGetChar(c)

                ' 文字列を獲得する


                s1 = GetString("</STYLE>")

                If s1.ToUpper = "</STYLE>" Then
                    UnGetString(s1)
                    vEndFlag = True
                    mInStyle = False
                    mSkipSpace = True
                Else
                    c = GetChar()
                    'スクリプトの中なのでそのまま追加
                    vToken.Str &= c
                End If
            End If
        Loop
        If c = vbNullChar Then
            mInStyle = False
        End If

        vToken.Def = TokenDef.eSTYLE
        ChageNewLine(vToken)

        Return vToken

    End Function

    ''' <summary>
    ''' (Private)
    ''' Tokenから改行の判別。
    ''' </summary>
    ''' <param name="vToken">トークン</param>
    ''' <remarks></remarks>
    Private Sub SetTokenOfCr(ByRef vToken As Token)

        SetPosition(vToken)

        Dim c As Char
        ' 文字を獲得する
        c = GetChar()
        mColumnCount = 0
        ' リターンコードをチェック
        If (c = vbLf) Then
            ' CRLF
            vToken.Str = CStr(mChar) & CStr(c)
            vToken.Def = TokenDef.eCRLF
        Else
            ' CR
            '改行を補正する。
            vToken.Str = CStr(mChar) & vbLf
            vToken.Def = TokenDef.eCRLF
            UnGetChar(c)
        End If



    End Sub

    ''' <summary>
    ''' (Private)
    ''' Tokenから改行の判別。
    ''' </summary>
    ''' <param name="vToken">トークン</param>
    ''' <remarks></remarks>
    Private Sub SetTokenOfLf(ByRef vToken As Token)

        ' The column is reset before the position is taken, so the token records column 0.
        mColumnCount = 0

        SetPosition(vToken)

        vToken.Str = vbCr & CStr(mChar)
        vToken.Def = TokenDef.eCRLF
    End Sub

    ''' <summary>
    ''' Copies the reader state into the token. mIndex and the counts move only on buffer reads, so
    ''' they reflect the furthest character read: after '&lt;' at offset 0 is read, StartPoint is 1,
    ''' and characters still waiting on the push-back stack make it run further ahead.
    ''' </summary>
    Private Sub SetPosition(ByRef vToken As Token)
        With vToken
            .StartPoint = mIndex
            .LineCount = mLineCount
            .ColumnCount = mColumnCount
        End With
    End Sub


    ''' <summary>
    ''' 空白文字の判定
    ''' </summary>
    ''' <param name="vChar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isWhiteSpace(ByRef vChar As Char) As Boolean
        ' Only ASCII space and tab; the ideographic space that OutOfTagProc trims is not a blank
        ' here.
        If (vChar = " " Or vChar = vbTab) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 改行コードの判定
    ''' </summary>
    ''' <param name="vChar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isReturn(ByRef vChar As Char) As Boolean
        If (vChar = vbLf Or vChar = vbCr) Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' 単一文字判定
    ''' </summary>
    ''' <param name="vChar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isAny(ByRef vChar As Char) As Boolean
        ' True for any character that is not a key of mAnyString, that is, any character that may
        ' continue a name.
        If mAnyString.ContainsKey(CStr(vChar)) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Delimiters that end a name: '&lt;', '&gt;', double quote, '/', '=', CR, LF, end of input,
    ''' space and tab. The apostrophe is not among them.
    ''' </summary>
    Private Sub SetAnyString()
        With mAnyString
            .Add("<", "")
            .Add(">", "")
            .Add("""", "")
            .Add("/", "")
            .Add("=", "")
            .Add(vbCr, "")
            .Add(vbLf, "")
            .Add(vbNullChar, "")
            .Add(" ", "")
            .Add(vbTab, "")
        End With
    End Sub


    ''' <summary>
    ''' アルファベット判定
    ''' </summary>
    ''' <param name="vChar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isAlpha(ByRef vChar As Char) As Boolean
        ' ASCII letters only; used by isText to spot a tag start.
        Dim vRegex As New Regex("[A-Za-z]")
        Return vRegex.Match(vChar).Success
    End Function

    ''' <summary>
    ''' ASCII判定
    ''' </summary>
    ''' <param name="vChar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isAscii(ByRef vChar As Char) As Boolean
        Dim vRegex As New Regex("[!-;?-~]")
        Return vRegex.Match(vChar).Success
    End Function


    ''' <summary>
    ''' 記号判定
    ''' </summary>
    ''' <param name="vChar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isSign(ByRef vChar As Char) As Boolean
        Dim vRegex1 As New Regex("[()+\-*/.]")

        If vRegex1.Match(vChar).Success Then
            Return False
        End If

        Dim vRegex As New Regex("[!-/:-@\[-`{-~]")
        Return vRegex.Match(vChar).Success
    End Function

    ''' <summary>
    ''' 漢字判定
    ''' </summary>
    ''' <param name="vChar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isKanji(ByRef vChar As Char) As Boolean
        ' Delegates to CommonLibClass.IsKanji; isText treats '<' followed by such a character as a
        ' tag start.
        Return CommonLibClass.IsKanji(vChar)
    End Function

    ''' <summary>
    ''' 数字判定
    ''' </summary>
    ''' <param name="vChar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isDigit(ByRef vChar As Char) As Boolean
        ' ASCII digits only.
        Dim vRegex As New Regex("[0-9]")
        Return vRegex.Match(vChar).Success
    End Function

    ''' <summary>
    ''' 次のトークンの取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MoveNext() As Boolean
        ' Always reads and stores one new token at the end of the list, then moves the index one
        ' step if a stored token lies ahead. From a fresh start the two stay in step and Current
        ' is the token just read; after Reset the index replays stored tokens from the first while
        ' each call still appends another. It returns True even at end of input, where Current.Def
        ' is eEOF, so callers must test for eEOF to stop.
        mTokens.Add(GetToken())

        If mTokenIndex < mTokens.Count - 1 Then
            mTokenIndex += 1
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' トークンインデックスをクリアする
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Reset()
        ' Only the index is reset; stored tokens and the reading position stay as they are.
        mTokenIndex = -1
    End Sub

    ''' <summary>
    ''' 指定されたインデックスのトークンを残し、他を削除する
    ''' </summary>
    ''' <param name="vIndex"></param>
    ''' <remarks></remarks>
    Public Sub ClearToken(ByVal vIndex As Integer)
        ' Keeps tokens 0 to vIndex and removes the rest: with 10 tokens and vIndex 3,
        ' RemoveRange(4, 6) leaves 4. The input read for the removed tokens is not restored and
        ' TokenIndex is unchanged, so Current throws if the index now lies beyond the list.
        Dim vCount As Integer = mTokens.Count

        If mTokens.Count > (vIndex + 1) Then

            mTokens.RemoveRange(vIndex + 1, vCount - (vIndex + 1))

        End If
    End Sub


    ''' <summary>
    ''' 文法エラーの文字列の返却
    ''' </summary>
    ''' <param name="vMeassage">エラーメッセージ</param>
    ''' <param name="vToken">Token</param>
    ''' <returns>文法エラー文字列</returns>
    ''' <remarks></remarks>
    Private Function GetErrorString(ByVal vMeassage As String, ByRef vToken As Token) As String
        ' Builds '文法エラー:' + message + '対象:' + at most the first 200 characters of the token text,
        ' then the line and column stored in the token.
        Dim vString As String
        If vToken.Str.Length > 200 Then
            vString = Microsoft.VisualBasic.Left(vToken.Str, 200)
        Else
            vString = vToken.Str
        End If
        Return "文法エラー:" & vMeassage & "対象:" & vString _
                & " 行:" & vToken.LineCount & " 列:" & vToken.ColumnCount
    End Function

    Private mNoEditTag As String
    ''' <summary>
    ''' コード化を行わないタグの指定的な属性（タグ名）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NoEditTag() As String
        Get
            Return mNoEditTag
        End Get
        Set(value As String)
            mNoEditTag = value
        End Set
    End Property

    ''' <summary>
    ''' Marker that must follow '&lt;!--', after optional spaces or tabs, for CommentProc to report
    ''' a virtual tag start.
    ''' </summary>
    Private mVirtualTagStr As String = "#tag"

    ''' <summary>
    ''' This and the other Enable fields start false: by default comments are still recognised, but
    ''' '&lt;![', other '&lt;!' forms, '&lt;?', '&lt;%', virtual tags and raw script or style bodies
    ''' are not.
    ''' </summary>
    Private mEnableVirtualTag As Boolean

    ' <summary>
    ' HTMLのタグとして認識されることがない文字列「<!--#tag名 属性 -->」
    ' </summary>
    ' <value></value>
    ' <returns></returns>
    ' <remarks></remarks>
    Private mEnableScript As Boolean
    Private mEnableStyle As Boolean
    Private mEnableAsp As Boolean
    Private mEnablePhp As Boolean
    Private mEnableExclamation As Boolean
    Private mEnableQuestion As Boolean
    Private mEnableConditionalSection As Boolean

    Public Property EnableScript() As Boolean
        Get
            Return mEnableScript
        End Get
        Set(value As Boolean)
            mEnableScript = value
        End Set
    End Property
    Public Property EnableStyle() As Boolean
        Get
            Return mEnableStyle
        End Get
        Set(value As Boolean)
            mEnableStyle = value
        End Set
    End Property
    Public Property EnableAsp() As Boolean
        Get
            Return mEnableAsp
        End Get
        Set(value As Boolean)
            mEnableAsp = value
        End Set
    End Property
    Public Property EnablePhp() As Boolean
        Get
            Return mEnablePhp
        End Get
        Set(value As Boolean)
            mEnablePhp = value
        End Set
    End Property
    Public Property EnableExclamation() As Boolean
        Get
            Return mEnableExclamation
        End Get
        Set(value As Boolean)
            mEnableExclamation = value
        End Set
    End Property
    Public Property EnableQuestion() As Boolean
        Get
            Return mEnableQuestion
        End Get
        Set(value As Boolean)
            mEnableQuestion = value
        End Set
    End Property
    Public Property EnableConditionalSection() As Boolean
        Get
            Return mEnableConditionalSection
        End Get
        Set(value As Boolean)
            mEnableConditionalSection = value
        End Set
    End Property
    Public Property EnableVirtualTag() As Boolean
        Get
            Return mEnableVirtualTag
        End Get
        Set(value As Boolean)
            mEnableVirtualTag = value
        End Set
    End Property
    Public Property VirtualTagStr() As String
        Get
            Return mVirtualTagStr
        End Get
        Set(value As String)
            mVirtualTagStr = value
        End Set
    End Property

End Class
