' Turns a CSS token stream into a tree of DataClass nodes by recursive descent, and also returns
' the token text it walks over as one string. Entry reads the first token and hands off to
' Statement, which calls RuleSet once per top-level rule; RuleSet goes on to Selector and
' Declaration for style rules, to Block or Declaration for at-rules, and records comments and
' excluded runs. The parse methods share the current token in mToken, and each returns with mToken
' on the token that ended it, so the caller's MoveNext steps past it. Nodes carry a TagName such
' as #AtRule, #Selector, #Property or #Comment, plus the line, column and start point of a token.
#Region "Imports"



#End Region

Public Class ParseOfCssClass

#Region "TokenDef"

#Region "宣言"

    ''' <summary>
    ''' Source of tokens; the parse methods switch its SkipSpace, Exclusion and string-memory
    ''' settings while a parse runs.
    ''' </summary>
    Private mStringTokenizer As StringTokenizerOfCssClass
    ''' <summary>
    ''' The current token that each Match test reads; it is assigned only right after the tokenizer
    ''' advances.
    ''' </summary>
    Private mToken As StringTokenizerOfCssClass.Token

    Private mData As DataClass
    ''' <summary>
    ''' The Top thread under the root; each top-level rule is added as an unnamed child of it.
    ''' </summary>
    Private mCurrentData As DataClass

    ''' <summary>
    ''' When on, each at-rule's full text is collected through the tokenizer's string memory and
    ''' stored on its node as AtRuleString.
    ''' </summary>
    Private mAtRuleStringMode As Boolean

    ''' <summary>
    ''' Comment text that, when a comment token equals it exactly, switches the tokenizer into
    ''' exclusion mode.
    ''' </summary>
    Private mExclusionStartString As String
    Private mExclusionEndString As String

    ''' <summary>
    ''' Node of the last exclusion start comment, kept until the following excluded-text token is
    ''' folded into it.
    ''' </summary>
    Private mTempTokenTread As DataClass

#End Region

#Region "Property"

    ''' <summary>
    ''' Compared with comment tokens in RuleSet, so a change takes effect at the next comment.
    ''' </summary>
    Public Property ExclusionStartString As String
        Get
            Return mExclusionStartString
        End Get
        Set(ByVal value As String)
            mExclusionStartString = value
        End Set
    End Property

    ''' <summary>
    ''' Handed to the tokenizer each time an exclusion starts.
    ''' </summary>
    Public Property ExclusionEndString As String
        Get
            Return mExclusionEndString
        End Get
        Set(ByVal value As String)
            mExclusionEndString = value
        End Set
    End Property


    Public Property AtRuleStringMode As Boolean
        Get
            Return mAtRuleStringMode
        End Get
        Set(ByVal value As Boolean)
            mAtRuleStringMode = value
        End Set
    End Property

    Public Property StringTokenizer As StringTokenizerOfCssClass
        Get
            Return mStringTokenizer
        End Get
        Set(ByVal value As StringTokenizerOfCssClass)
            mStringTokenizer = value
        End Set
    End Property

    Public ReadOnly Property Data As MarkupTreeLib.BelvoRo.VB.DataClass
        Get
            Return mData
        End Get
    End Property


#End Region

    ''' <summary>
    ''' Builds the root and its Top thread tagged #Top; the tokenizer is not advanced here, Entry
    ''' does that.
    ''' </summary>
    Public Sub New(ByVal vStringTokens As StringTokenizerOfCssClass, ByVal vExclusionStartString As String, _
              ByVal vExclusionEndString As String)
        mStringTokenizer = vStringTokens

        mExclusionStartString = vExclusionStartString
        mExclusionEndString = vExclusionEndString

        mData = New DataClass
        mCurrentData = mData.CreateThread("Top")

        mCurrentData.AddData("#Top", "TagName")

    End Sub

    Public Delegate Function DelegateisEmptyElement(ByVal vTagName As String) As Boolean

#Region "Parse部"

#Region "BNF"

#Region "CSS"

    'CSS::= Statement
    'RuleSet
    'Declaration

#End Region


#End Region

#Region "Parse"

    ''' <summary>
    ''' Reads the first token straight from the tokenizer, so a leading CRLF is not skipped; RuleSet
    ''' matches no branch on it and adds only an empty child. Any exception, grammar errors
    ''' included, is rethrown with its message wrapped and a line break added.
    ''' </summary>
    Public Function Entry() As String
        Try

            mStringTokenizer.MoveNext()

            mToken = mStringTokenizer.Current

            Return CSS()

        Catch ex As Exception
            Throw New Exception("実行エラー (" & ex.Message & ")" & vbCrLf)
        End Try
    End Function


#Region "Statement"


    Private Function CSS() As String

        ' The whole sheet is one Statement started with empty text.
        Return Statement("")

    End Function


    Private Function Statement(ByVal vRet As String) As String

        '文頭から、ステートメントを分解してツリー構造にしてもう少し操作しやすくする。

        '空白、改行はスキップされている前提ある。

        'Statement ::= RuleSet Statement | epsilon
        'RuleSet :: = AtRule  |  StyleRule
        'AtRule::= ATSIGN String OPTIONAL_BLANK  SEMICOLON | ATSIGN String OPTIONAL_BLANK  Block
        'StyleRule ::= Selector Block

        Dim ret As String = vRet

        ' The first rule is parsed before the EOF test, so empty input still runs RuleSet once,
        ' which matches no branch on EOF and adds an empty child node.
        Dim vOne As String = RuleSet(mCurrentData)
        ret += vOne


        ' Steps past the token the rule ended on, such as } of a style rule, ; of an at-rule, or a
        ' comment.
        MoveNext()

        While Not Match(StringTokenizerOfCssClass.TokenDef.eEOF)
            vOne = RuleSet(mCurrentData)

            ret += vOne

            MoveNext()
        End While


        Return ret

    End Function

    ''' <summary>
    ''' Picks a branch by the current token kind: at-keyword, selector start (identifier, tilde or
    ''' colon), comment, or excluded text; any other kind leaves the new child empty and returns
    ''' empty text. Each branch writes into a fresh unnamed child of vThread.
    ''' </summary>
    Private Function RuleSet(ByVal vThread As DataClass) As String
        Dim ret As String = ""

        Dim xThread As DataClass = vThread.CreateThread("")

        If Match(StringTokenizerOfCssClass.TokenDef.eATKEYWORD) Then

            ' Memory is seeded with the at-keyword here, then read back and cleared after the
            ' rule's end token, so it holds this at-rule only.
            If mAtRuleStringMode Then
                mStringTokenizer.StringMemoryFlag = True
                mStringTokenizer.StringMemory.Append(mToken.Str)
            End If

            xThread.AddData(mToken.LineCount, "LineCount")
            xThread.AddData(mToken.ColumnCount, "ColumnCount")
            xThread.AddData(mToken.StartPoint, "StartPoint")


            xThread.AddData("#AtRule", "TagName")
            xThread.AddData(mToken.Str, "Rule")

            Dim vStr As String = mToken.Str

            ret += mToken.Str

            MoveNext()
            ' A colon after the at-keyword must be followed by an identifier; tokens @media, :,
            ' print give Rule "@media:print".
            If Match(StringTokenizerOfCssClass.TokenDef.eCOLON) Then
                ret += mToken.Str
                MoveNext()
                If Match(StringTokenizerOfCssClass.TokenDef.eIDENT) Then

                    'メディアタイプの情報が付加される。

                    xThread.AddData(xThread.DataValue("Rule") & ":" & mToken.Str, "Rule")

                    ret += mToken.Str
                    MoveNext()
                Else
                    Throw New Exception(GetErrorString("@規則の:後ろが不正です。"))
                End If
            End If

            ' Prelude tokens up to ;, { or EOF build up the Value entry; a token Any rejects
            ' throws an exception with an empty message that is not caught here.
            While Not (Match(StringTokenizerOfCssClass.TokenDef.eSEMICOLON) Or Match(StringTokenizerOfCssClass.TokenDef.eBRACE_L) Or Match(StringTokenizerOfCssClass.TokenDef.eEOF))
                ret += Any(xThread, "Value")
                MoveNext()

            End While

            If Match(StringTokenizerOfCssClass.TokenDef.eSEMICOLON) Then
                ret += mToken.Str
            ElseIf Match(StringTokenizerOfCssClass.TokenDef.eBRACE_L) Then

                ' Case-insensitive prefix test: @page and @font-face bodies hold properties and go
                ' to Declaration; any other at-rule body, such as @media, holds rules and goes to
                ' Block.
                If Left(vStr.ToLower, 5) = "@page" Or _
                               Left(vStr.ToLower, 10) = "@font-face" Then

                    ret += Declaration(xThread)
                Else
                    ret += Block(xThread)
                End If
            Else
                Throw New Exception(GetErrorString("@規則の終端にセミコロン、またはブロックがありません。"))
            End If

            If mAtRuleStringMode Then
                mStringTokenizer.StringMemoryFlag = False
                xThread.AddData(mStringTokenizer.StringMemory.ToString, "AtRuleString")
                mStringTokenizer.ClearStringMemory()
            End If
        ElseIf Match(StringTokenizerOfCssClass.TokenDef.eIDENT) OrElse _
                      Match(StringTokenizerOfCssClass.TokenDef.eTILDE) OrElse _
                      Match(StringTokenizerOfCssClass.TokenDef.eCOLON) Then

            ' Selector leaves mToken on { or EOF; only { is accepted as the start of the
            ' declaration block.
            ret += Selector(xThread)

            If Match(StringTokenizerOfCssClass.TokenDef.eBRACE_L) Then
                ret += Declaration(xThread)
            Else

                Throw New Exception(GetErrorString("セレクタの後に{がありません。"))
            End If
        ElseIf Match(StringTokenizerOfCssClass.TokenDef.eCOMMENT) Then

            'ネストは評価しないためそのまま、需要が出たらその都度。
            '中でネストしている場合でもテキストだけ。

            If mToken.Str = mExclusionStartString Then


                ' An exact match with the exclusion start string puts the tokenizer into exclusion
                ' mode with the matching end string; the node is saved in mTempTokenTread so the
                ' excluded-text token that follows can be appended to it.
                mStringTokenizer.Exclusion = True
                mStringTokenizer.ExclusionEndString = mExclusionEndString

                mTempTokenTread = xThread
                xThread.AddData(mToken.LineCount, "LineCount")
                xThread.AddData(mToken.ColumnCount, "ColumnCount")
                xThread.AddData(mToken.StartPoint, "StartPoint")


                xThread.AddData("#Exclusion", "TagName")
                xThread.AddData(mToken.Str, "ExclusionString")
            Else
                xThread.AddData(mToken.LineCount, "LineCount")
                xThread.AddData(mToken.ColumnCount, "ColumnCount")
                xThread.AddData(mToken.StartPoint, "StartPoint")


                xThread.AddData("#Comment", "TagName")
                xThread.AddData(mToken.Str, "Comment")
            End If

            ret += mToken.Str

        ElseIf Match(StringTokenizerOfCssClass.TokenDef.eEXCLUSION_STRING) Then
            ' The fresh child made above stays empty; the text is appended to the node saved by
            ' the exclusion start comment, whose position fields take this token's values. This
            ' branch relies on such a start comment earlier in the parse having set
            ' mTempTokenTread.
            With mTempTokenTread
                .AddData(mToken.LineCount, "LineCount")
                .AddData(mToken.ColumnCount, "ColumnCount")
                .AddData(mToken.StartPoint, "StartPoint")

                .AddData("#Exclusion", "TagName")
                .AddData(.DataValue("ExclusionString") & mToken.Str, "ExclusionString")

            End With


            ' Cleared so each excluded run pairs with one start comment.
            mTempTokenTread = Nothing

            ret += mToken.Str

        End If

        Return ret

    End Function


    ''' <summary>
    ''' Parses a { ... } body of nested rules into a child named Block; starts with mToken on { and
    ''' returns with it on the closing } or EOF, leaving that token to the caller.
    ''' </summary>
    Private Function Block(ByVal vThread As DataClass) As String
        Dim ret As String = ""

        Dim xThread As DataClass = vThread.CreateThread("Block")

        ret += mToken.Str

        MoveNext()

        Dim vOne As String

        While Not (Match(StringTokenizerOfCssClass.TokenDef.eBRACE_R) Or _
                   Match(StringTokenizerOfCssClass.TokenDef.eEOF))

            ' A bare nested { recurses; the } it stops on is appended at the bottom of the loop.
            If Match(StringTokenizerOfCssClass.TokenDef.eBRACE_L) Then
                vOne = Block(xThread)
                ret += vOne
            ElseIf Match(StringTokenizerOfCssClass.TokenDef.eSEMICOLON) Then
                ret += mToken.Str
            Else
                vOne = RuleSet(xThread)
                ret += vOne
            End If

            ' Appends the token the branch stopped on, e.g. the } that closed a nested block or
            ' rule, before stepping past it.
            ret += mToken.Str
            MoveNext()

        End While

        Return ret

    End Function

    ''' <summary>
    ''' Each pass appends the current { or ; and advances; a } right after it, as with a trailing
    ''' semicolon, ends the loop, else the next property goes into a new unnamed child of the
    ''' Property thread. For a{color:red;} the passes append { then ;, and the loop stops on },
    ''' which is left current.
    ''' </summary>
    Private Function Declaration(ByVal vThread As DataClass) As String
        Dim ret As String = ""

        ' The Property child is made once here and fetched by name on each pass.
        vThread.CreateThread("Property")

        While Not (Match(StringTokenizerOfCssClass.TokenDef.eBRACE_R) Or _
                   Match(StringTokenizerOfCssClass.TokenDef.eEOF))

            ret += mToken.Str

            MoveNext()
            If Match(StringTokenizerOfCssClass.TokenDef.eBRACE_R) Then
                Exit While
            End If

            ret += _Property(vThread.Thread("Property").CreateThread(""))
        End While

        Return ret

    End Function

    ''' <summary>
    ''' A comment is recorded but not consumed: mToken stays on it, and Declaration's next pass
    ''' appends its text and advances. A property is name, colon, then _Value, which returns on ;, }
    ''' or EOF.
    ''' </summary>
    Private Function _Property(ByVal vThread As DataClass) As String
        Dim ret As String = ""

        If Match(StringTokenizerOfCssClass.TokenDef.eCOMMENT) Then

            vThread.AddData(mToken.LineCount, "LineCount")
            vThread.AddData(mToken.ColumnCount, "ColumnCount")
            vThread.AddData(mToken.StartPoint, "StartPoint")


            vThread.AddData("#Comment", "TagName")
            vThread.AddData(mToken.Str, "Comment")


        ElseIf Match(StringTokenizerOfCssClass.TokenDef.eIDENT) Then

            vThread.AddData(mToken.LineCount, "LineCount")
            vThread.AddData(mToken.ColumnCount, "ColumnCount")
            vThread.AddData(mToken.StartPoint, "StartPoint")

            vThread.AddData(mToken.Str, "Name")
            vThread.AddData("#Property", "TagName")
            ret += mToken.Str

            MoveNext()

            If Match(StringTokenizerOfCssClass.TokenDef.eCOLON) Then
                ret += mToken.Str
                ' This move runs with SkipSpace still on, so line breaks between the colon and the
                ' value are skipped.
                MoveNext()

                ret += _Value(vThread)
            Else
                Throw New Exception(GetErrorString("プロパティの名前の後ろのコロンがありません。"))
            End If

        Else
            Throw New Exception(GetErrorString("プロパティの名前がありません。"))
        End If


        Return ret

    End Function


    ''' <summary>
    ''' Called with mToken on the selector's first token; stores the groups under the rule node's
    ''' SList child and returns with mToken on { or EOF.
    ''' </summary>
    Private Function Selector(ByVal vThread As DataClass) As String
        Dim ret As String = ""

        Dim SelectorOptionalListTread As DataClass = Nothing
        Dim SelectorTread As DataClass = Nothing


        vThread.AddData(mToken.LineCount, "LineCount")
        vThread.AddData(mToken.ColumnCount, "ColumnCount")
        vThread.AddData(mToken.StartPoint, "StartPoint")


        vThread.AddData("#Selector", "TagName")
        vThread.CreateThread("SList")

        SelectorOptionalListTread = vThread.Thread("SList").CreateThread("")

        Dim flagHaveName As Boolean

        ' A colon, "[", "+", "~" or "(" and the token after it join the current #SelectorList
        ' node, while a plain token with no sign before it starts a new node. ">" is a node of its
        ' own, which the tree shows as the child-selector mark of the next level. For "a:hover,
        ' div p", SList gets two entries: the first holds one node with Selector "a:hover", and the
        ' second holds two nodes, "div" and "p".
        While Not (Match(StringTokenizerOfCssClass.TokenDef.eBRACE_L) Or Match(StringTokenizerOfCssClass.TokenDef.eEOF))

            ' Any error inside, including one thrown by Any, is replaced by one selector-value
            ' message carrying the current token's position.
            Try
                ' A comma opens a new SList entry and clears the flag and the current node, so
                ' the next token, plain or a sign, starts a new node.
                If Match(StringTokenizerOfCssClass.TokenDef.eCOMMA) Then
                    SelectorOptionalListTread = vThread.Thread("SList").CreateThread("")
                    SelectorTread = Nothing
                    flagHaveName = False
                Else
                    If flagHaveName Then
                        flagHaveName = CheckSign()
                    ElseIf Match(StringTokenizerOfCssClass.TokenDef.eCOLON) Or Match(StringTokenizerOfCssClass.TokenDef.eBRACKET_L) Or Match(StringTokenizerOfCssClass.TokenDef.ePLUS) _
                                                Or Match(StringTokenizerOfCssClass.TokenDef.eTILDE) Or Match(StringTokenizerOfCssClass.TokenDef.ePAREN_L) Then

                        ' A sign that opens the selector or follows a comma has no node yet, so
                        ' one is made here.
                        If SelectorTread Is Nothing Then
                            SelectorTread = SelectorOptionalListTread.CreateThread("")
                            SelectorTread.AddData(mToken.LineCount, "LineCount")
                            SelectorTread.AddData(mToken.ColumnCount, "ColumnCount")
                            SelectorTread.AddData(mToken.StartPoint, "StartPoint")


                            SelectorTread.AddData("#SelectorList", "TagName")
                        End If

                        flagHaveName = True
                    Else

                        SelectorTread = SelectorOptionalListTread.CreateThread("")
                        SelectorTread.AddData(mToken.LineCount, "LineCount")
                        SelectorTread.AddData(mToken.ColumnCount, "ColumnCount")
                        SelectorTread.AddData(mToken.StartPoint, "StartPoint")


                        SelectorTread.AddData("#SelectorList", "TagName")
                        flagHaveName = False
                    End If

                    ' Each non-comma token is passed to Any for the Selector entry of the current
                    ' node; for ( or [ Any takes the whole bracketed run.
                    ret += Any(SelectorTread, "Selector")

                    ' Decides whether the next token joins this node: true after a colon, [, + or
                    ' ~.
                    flagHaveName = CheckSign()
                End If


            Catch ex As Exception
                Throw New Exception(GetErrorString("識別子の値が不正です。"))
            End Try

            MoveNext()

        End While

        Return ret
    End Function

    ''' <summary>
    ''' ( is not in this set; after Any takes a parenthesized run mToken is on ), so the next plain
    ''' token starts a new node.
    ''' </summary>
    Private Function CheckSign() As Boolean
        Dim flagHaveName As Boolean
        If Match(StringTokenizerOfCssClass.TokenDef.eCOLON) Or Match(StringTokenizerOfCssClass.TokenDef.eBRACKET_L) Or Match(StringTokenizerOfCssClass.TokenDef.ePLUS) _
                                        Or Match(StringTokenizerOfCssClass.TokenDef.eTILDE) Then
            flagHaveName = True
        Else
            flagHaveName = False
        End If
        Return flagHaveName
    End Function


    Private Function _Value(ByVal vThread As DataClass) As String
        Dim ret As String = ""

        ' With SkipSpace off, MoveNext also stops on CRLF tokens, which Any accepts and keeps in
        ' the Value entry.
        mStringTokenizer.SkipSpace = False

        While Not (Match(StringTokenizerOfCssClass.TokenDef.eSEMICOLON) Or Match(StringTokenizerOfCssClass.TokenDef.eBRACE_R) Or Match(StringTokenizerOfCssClass.TokenDef.eEOF))

            Try
                ret += Any(vThread, "Value")
                MoveNext()

            Catch ex As Exception
                ' Inner errors, including the empty-message one from Any, are replaced by one
                ' property-value message.
                Throw New Exception(GetErrorString("プロパティの値が不正です。"))
            End Try

        End While

        ' Restored before returning, so Declaration's next move skips line breaks again.
        mStringTokenizer.SkipSpace = True

        Return ret
    End Function


    ''' <summary>
    ''' Appends the current token to vThread's vName entry, creating it on first use, and returns
    ''' its text. ; and } are returned but not stored, EOF gives empty text, and any other kind
    ''' throws an exception with an empty message for the caller to replace.
    ''' </summary>
    Private Function Any(ByVal vThread As DataClass, ByVal vName As String) As String
        Dim ret As String = ""

        If Match(StringTokenizerOfCssClass.TokenDef.eIDENT) Or Match(StringTokenizerOfCssClass.TokenDef.eSTRING) Or _
                        Match(StringTokenizerOfCssClass.TokenDef.eSTRING) Or Match(StringTokenizerOfCssClass.TokenDef.eCOLON) Or _
                        Match(StringTokenizerOfCssClass.TokenDef.eSPACE) Or Match(StringTokenizerOfCssClass.TokenDef.eCOMMA) Or _
                        Match(StringTokenizerOfCssClass.TokenDef.eTILDE) Or Match(StringTokenizerOfCssClass.TokenDef.ePLUS) Or _
                        Match(StringTokenizerOfCssClass.TokenDef.eGT) Or Match(StringTokenizerOfCssClass.TokenDef.eCRLF) Then

            With vThread
                If .Exists(vName) Then
                    vThread.AddData(.DataValue(vName) & mToken.Str, vName)
                Else
                    vThread.AddData(mToken.Str, vName)
                End If
            End With

            ret += mToken.Str

        ElseIf Match(StringTokenizerOfCssClass.TokenDef.ePAREN_L) Then
            With vThread
                If .Exists(vName) Then
                    vThread.AddData(.DataValue(vName) & mToken.Str, vName)
                Else
                    vThread.AddData(mToken.Str, vName)
                End If
            End With

            ret += mToken.Str

            MoveNext()
            ' Nested ( or [ recurse, so for tokens ( a ( b ) ) the stored value grows to (a(b));
            ' EOF before the close throws.
            While Not (Match(StringTokenizerOfCssClass.TokenDef.ePAREN_R) Or _
                       Match(StringTokenizerOfCssClass.TokenDef.eEOF))

                ret += Any(vThread, vName)
                MoveNext()
            End While

            If Match(StringTokenizerOfCssClass.TokenDef.eEOF) Then
                Throw New Exception(GetErrorString("(が閉じられていません。"))
            Else
                ' The closing token is stored and left current, so the caller's MoveNext steps
                ' past it.
                With vThread
                    If .Exists(vName) Then
                        vThread.AddData(.DataValue(vName) & mToken.Str, vName)
                    Else
                        vThread.AddData(mToken.Str, vName)
                    End If
                End With

            End If
        ElseIf Match(StringTokenizerOfCssClass.TokenDef.eBRACKET_L) Then
            With vThread
                If .Exists(vName) Then
                    vThread.AddData(.DataValue(vName) & mToken.Str, vName)
                Else
                    vThread.AddData(mToken.Str, vName)
                End If
            End With

            ret += mToken.Str

            MoveNext()
            While Not (Match(StringTokenizerOfCssClass.TokenDef.eBRACKET_R) Or _
                       Match(StringTokenizerOfCssClass.TokenDef.eEOF))

                ret += Any(vThread, vName)
                MoveNext()
            End While

            If Match(StringTokenizerOfCssClass.TokenDef.eEOF) Then
                Throw New Exception(GetErrorString("[が閉じられていません。"))
            Else
                With vThread
                    If .Exists(vName) Then
                        vThread.AddData(.DataValue(vName) & mToken.Str, vName)
                    Else
                        vThread.AddData(mToken.Str, vName)
                    End If
                End With
            End If

        ElseIf Match(StringTokenizerOfCssClass.TokenDef.eSEMICOLON) _
            Or Match(StringTokenizerOfCssClass.TokenDef.eBRACE_R) _
                Then
            ret += mToken.Str

        ElseIf Not Match(StringTokenizerOfCssClass.TokenDef.eEOF) Then
            Throw New Exception("")

        End If

        Return ret
    End Function

#End Region


    ''' <summary>
    ''' Joins with one space unless the source is empty: ("", "x") gives "x", ("a", "b") gives "a
    ''' b".
    ''' </summary>
    Private Function AddString(ByVal vSource As String, ByVal vAddStr As String) As String
        Dim ret As String

        If vSource.Length = 0 Then
            ret = vAddStr
        Else
            ret = vSource & " " & vAddStr
        End If

        Return ret

    End Function

#End Region

#Region "共用関数"

    ''' <summary>
    ''' Advances straight through the tokenizer only when the current token has the expected kind,
    ''' without MoveNext's CRLF skipping; otherwise throws a grammar error with an empty message.
    ''' </summary>
    Private Sub XMatch(ByVal vNumber As Integer)
        If vNumber = mToken.Def Then
            mStringTokenizer.MoveNext()
            mToken = mStringTokenizer.Current
        Else
            Throw New Exception(GetErrorString(""))
        End If
    End Sub

    ''' <summary>
    ''' Compares a token-kind number with the current token's Def; it never advances.
    ''' </summary>
    Private Function Match(ByVal vNumber As Integer) As Boolean
        Dim ret As Boolean

        If vNumber = mToken.Def Then
            ret = True
        Else
            ret = False
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Advances at least once, then keeps going while CheckMoveNextCondition rejects the token, so
    ''' with SkipSpace on a run of CRLF tokens is passed over.
    ''' </summary>
    Private Sub MoveNext()
        Do
            mStringTokenizer.MoveNext()

            mToken = mStringTokenizer.Current
        Loop While Not CheckMoveNextCondition()

    End Sub

    ''' <summary>
    ''' Accepts any token when SkipSpace is off, and any token but CRLF when it is on.
    ''' </summary>
    Private Function CheckMoveNextCondition() As Boolean
        Dim ret As Boolean

        If mStringTokenizer.SkipSpace Then
            If mToken.Def <> StringTokenizerOfCssClass.TokenDef.eCRLF Then
                ret = True
            Else
                ret = False
            End If
        Else
            ret = True
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Builds the grammar-error text from the message, the current token cut to its first 200
    ''' characters, and its line and column.
    ''' </summary>
    Private Function GetErrorString(ByVal vMeassage As String) As String
        Dim strPartial As String

        If mToken.Str.Length > 200 Then
            strPartial = Left(mToken.Str, 200)
        Else
            strPartial = mToken.Str
        End If

        Return "文法エラー:" & vMeassage & "対象:" & strPartial & " 行:" & mToken.LineCount & _
            " 列:" & mToken.ColumnCount

    End Function

#End Region

#End Region

#End Region

End Class
