' Parses a stream of HTML tokens into a DataClass tree while rebuilding the markup text, and
' separately assembles SQL WHERE conditions from nested blocks. In ParseOfHtmlClass, Entry primes
' the tokenizer and ElementList calls Element once per construct until end of input. Element
' consumes a whole start tag, end tag or leaf token and adds a node under mCurrentData. It moves
' mCurrentData down into a start tag's child thread, or back up after the matching end tag. Open
' tag names, their lines and, in slash mode, their self-closed flags sit on parallel stacks that
' end tags and the final check pop together, while tokenizer modes (OutOfTag, InScript, InStyle,
' InNoEditTag, SkipSpace) are switched as tags open and close. SqlBlockClass stores each condition
' beside the logical operator current when it was added and joins them in CreateWhere, recursing
' into nested blocks.
Imports System.Text.RegularExpressions

Public Class ParseOfHtmlClass
    ''' <summary>
    ''' Decides from a tag name and the caller's table whether the element takes no end tag;
    ''' consulted whenever slash mode is off.
    ''' </summary>
    Public Delegate Function DelegateisEmptyElement(vTagName As String, ByRef EmptyElement As Hashtable) As Boolean
    Private mDelegateisEmptyElement As DelegateisEmptyElement

    Private mStringTokenizer As StringTokenizerOfHtmlClass
    Property StringTokenizer As StringTokenizerOfHtmlClass
        Get
            Return mStringTokenizer
        End Get
        Set(ByVal Value As StringTokenizerOfHtmlClass)
            mStringTokenizer = Value
        End Set
    End Property
    ''' <summary>
    ''' Current token; Element is entered with it on the first token of a construct and leaves it on
    ''' that construct's last token, which ElementList then steps past.
    ''' </summary>
    Private mToken As StringTokenizerOfHtmlClass.Token

    Private mData As DataClass

    ''' <summary>
    ''' Thread that new nodes are added to: starts at the "Top" thread, moves into a start tag's
    ''' "+-" child thread and back out at its end tag.
    ''' </summary>
    Private mCurrentData As DataClass

    ''' <summary>
    ''' False while reading inside a tag and True after its closing token; only while it is False
    ''' can MoveNext skip line breaks.
    ''' </summary>
    Private mTextArea As Boolean

    ''' <summary>
    ''' Set after a tag, comment or other markup token so that a single line break right after it is
    ''' dropped instead of stored as text.
    ''' </summary>
    Private mCloseTag As Boolean

    ''' <summary>
    ''' Set on reading a SCRIPT start tag name; it turns into tokenizer script mode only when that
    ''' tag's closing token is reached.
    ''' </summary>
    Private mScriptSubFlag As Boolean

    Private mScriptFlag As Boolean

    ''' <summary>
    ''' Same two-step scheme as the script flags, for STYLE tags.
    ''' </summary>
    Private mStyleSubFlag As Boolean
    Private mStyleFlag As Boolean

    ''' <summary>
    ''' Pending no-edit tag, set on its name and acted on at its closing token.
    ''' </summary>
    Private mNoEditSubFlag As Boolean

    ''' <summary>
    ''' One entry per open no-edit tag; the tokenizer leaves no-edit mode only when the count drops
    ''' back to zero, so nested no-edit tags keep the mode on.
    ''' </summary>
    Private mNoEditFlag As New Stack()

    Private mEmptyElement As Hashtable

    ''' <summary>
    ''' Upper-case tag names whose content the tokenizer treats as no-edit; created empty and filled
    ''' through the NoEditTag property, and looked up with ToUpper, so mixed-case keys would never
    ''' match.
    ''' </summary>
    Private mNoEditTag As Hashtable

    ''' <summary>
    ''' Names of open start tags; mTagRowNoStack holds their line numbers and, in slash mode,
    ''' mEmptyElementStack their self-closed flags, pushed and popped together.
    ''' </summary>
    Private mTagStack As New Stack()

    Private mTagRowNoStack As New Stack()

    Private mEmptyElementStack As New Stack()

    ''' <summary>
    ''' When True, a '/' before '&gt;' marks an element empty; when False the delegate decides from
    ''' the tag name alone.
    ''' </summary>
    Private mEmptyElementShashMode As Boolean

    ''' <summary>
    ''' Slash seen in the current start tag; pushed onto mEmptyElementStack at the '&gt;' and then
    ''' reset for the next tag.
    ''' </summary>
    Private mEndTagFlag As Boolean = False

    ReadOnly Property Data As DataClass
        Get
            Return mData
        End Get
    End Property

    ReadOnly Property NoEditTag As Hashtable
        Get
            Return mNoEditTag
        End Get
    End Property

    ''' <summary>
    ''' Top-level nodes go into the root's "Top" thread, which is where mCurrentData starts.
    ''' </summary>
    Sub New(vStringTokens As StringTokenizerOfHtmlClass, pDelegateisEmptyElement As DelegateisEmptyElement, vEmptyElement As Hashtable, vEmptyElementShashMode As Boolean)
        mStringTokenizer = vStringTokens
        mDelegateisEmptyElement = pDelegateisEmptyElement
        mEmptyElement = vEmptyElement
        mNoEditTag = New Hashtable

        mData = New DataClass
        mCurrentData = mData.CreateThread("Top")
        mEmptyElementShashMode = vEmptyElementShashMode
    End Sub

    ''' <summary>
    ''' Moves onto the first token before parsing, since Element reads mToken without advancing; any
    ''' failure, syntax errors included, is rethrown with an execution-error prefix around the inner
    ''' message.
    ''' </summary>
    Public Function Entry() As String
        Try
            mStringTokenizer.MoveNext()
            mToken = mStringTokenizer.Current

            Return Html()
        Catch ex As Exception
            Throw New Exception("実行エラー (" & ex.Message & ")" & vbCrLf)
        End Try
    End Function

    Private Function Html() As String
        Return ElementList()
    End Function

    ''' <summary>
    ''' Returns the concatenated text of every construct. The first Element call sits outside the
    ''' loop because MoveNext must follow each construct before the EOF test; an input that is only
    ''' EOF still runs Element once and lands in its text branch.
    ''' </summary>
    Private Function ElementList(Optional vRet As String = "") As String

        Dim sRet As String = vRet

        Dim sWork As String
        sWork = Element()                   'Tag|TEXT|comment
        sRet &= sWork
        MoveNext()
        While Not Match(StringTokenizerOfHtmlClass.TokenDef.eEOF)
            sWork = Element()               'Tag|TEXT|comment
            sRet &= sWork

            MoveNext()
        End While

        Dim sErrorString As String = ""
        While mTagStack.Count <> 0
            ' In slash mode the pushed self-closed flag decides; otherwise the delegate is asked
            ' about the tag on top of the stack.
            If mEmptyElementShashMode Then
                If mEmptyElementStack.Pop Then
                    mTagRowNoStack.Pop()
                    mTagStack.Pop()
                Else
                    sErrorString &= mTagRowNoStack.Pop() & "行目のタグ「" & mTagStack.Pop() & "」の終了タグがありません。" & vbCrLf
                End If
            Else
                If mDelegateisEmptyElement.Invoke(mTagStack.Peek(), mEmptyElement) Then
                    mTagRowNoStack.Pop()
                    mTagStack.Pop()
                Else
                    sErrorString &= mTagRowNoStack.Pop() & "行目のタグ「" & mTagStack.Pop() & "」の終了タグがありません。" & vbCrLf
                End If
            End If
        End While

        If sErrorString.Length > 0 Then
            Throw New Exception(GetErrorString(sErrorString))
        End If

        Return sRet
    End Function

    ''' <summary>
    ''' Handles one construct starting at mToken and returns its text; start and end tags are
    ''' rebuilt from their tokens with normalized spacing, other tokens are returned as they are.
    ''' </summary>
    Private Function Element() As String
        Dim sRet As String = ""
        Dim work As DataClass
        Dim IsVirtual As Boolean = False

        ' A virtual start token is handled like '<', but the node is marked Virtual.
        If Match(StringTokenizerOfHtmlClass.TokenDef.eLT) Or Match(StringTokenizerOfHtmlClass.TokenDef.eVIRTUAL_TAG_ST) Then
            'StartTag |   EmptyElementTag
            IsVirtual = Match(StringTokenizerOfHtmlClass.TokenDef.eVIRTUAL_TAG_ST)

            ' The node is created before it is known whether this is a start or end tag; clearing
            ' mTextArea lets MoveNext skip line breaks inside the tag.
            work = mCurrentData.CreateThread("")
            mTextArea = False
            work.AddData(mToken.LineCount, "LineCount")
            work.AddData(mToken.ColumnCount, "ColumnCount")
            work.AddData(mToken.StartPoint, "StartPoint")

            sRet &= mToken.Str
            MoveNext()
            While Match(StringTokenizerOfHtmlClass.TokenDef.eSPACE)
                MoveNext()
            End While
            ' An identifier right after '<' makes this a start tag.
            If Match(StringTokenizerOfHtmlClass.TokenDef.eIDENT) Then
                ' Only flags are set here; tokenizer modes change at the closing '>' so the
                ' attributes are still tokenized normally.
                If mStringTokenizer.EnableScript Then
                    If mToken.Str.ToUpper = "SCRIPT" Then
                        mScriptSubFlag = True
                    End If
                End If

                If mStringTokenizer.EnableStyle Then
                    If mToken.Str.ToUpper = "STYLE" Then
                        mStyleSubFlag = True
                    End If
                End If

                If mNoEditTag.ContainsKey(mToken.Str.ToUpper) Then
                    mNoEditSubFlag = True
                    StringTokenizer.NoEditTag = mToken.Str.ToUpper()
                End If

                With work
                    .AddData(mToken.Str, "TagName")
                    If IsVirtual Then
                        .AddData("True", "Virtual")
                    End If
                End With
                sRet &= mToken.Str
                MoveNext()

                ' Carries a name from its token to the value that may follow.
                Dim sAttributeName As String = ""
                work.CreateThread("AttributeName")
                ' Each pass handles one attribute, a stray string, a space or a slash. Names and
                ' values go into separate AttributeName and AttributeValue threads, one of each
                ' per attribute, so their order pairs them; a name with no value gets an empty
                ' value.
                While Match(StringTokenizerOfHtmlClass.TokenDef.eIDENT) _
                          Or Match(StringTokenizerOfHtmlClass.TokenDef.eSTRING) _
                          Or Match(StringTokenizerOfHtmlClass.TokenDef.eSPACE) _
                          Or Match(StringTokenizerOfHtmlClass.TokenDef.eSLASH)

                    Dim wAttributeNames As DataClass
                    wAttributeNames = work.CreateThread("AttributeName")

                    If Match(StringTokenizerOfHtmlClass.TokenDef.eIDENT) Then
                        sAttributeName = mToken.Str
                        ' AddString puts one space before the name, e.g. "<div" becomes "<div
                        ' class", and then "=" and "\"x\"" give <div class="x">.
                        sRet = AddString(sRet, mToken.Str)
                        MoveNext()
                        If Match(StringTokenizerOfHtmlClass.TokenDef.eEQUAL) Then
                            sRet &= mToken.Str
                            MoveNext()
                            If Match(StringTokenizerOfHtmlClass.TokenDef.eSTRING) Then
                                wAttributeNames.AddData(sAttributeName, "")
                                work.CreateThread("AttributeValue").AddData(mToken.Str, "")
                                sRet &= mToken.Str
                                MoveNext()
                            ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eIDENT) Then
                                wAttributeNames.AddData(sAttributeName, "")
                                work.CreateThread("AttributeValue").AddData(mToken.Str, "")
                                sRet &= mToken.Str
                                MoveNext()
                            Else
                                Throw New Exception(GetErrorString("属性の値が不正です。"))
                            End If
                        ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eIDENT) Then
                            wAttributeNames.AddData(sAttributeName, "")
                            work.CreateThread("AttributeValue").AddData("", "")
                        ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eSTRING) Then
                            wAttributeNames.AddData(sAttributeName, "")
                            work.CreateThread("AttributeValue").AddData("", "")
                        ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eSLASH) Then
                            wAttributeNames.AddData(sAttributeName, "")
                            work.CreateThread("AttributeValue").AddData("", "")
                            If mEmptyElementShashMode Then
                                mEndTagFlag = True
                                work.AddData("True", "Empty")
                            End If
                        ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eGT) Then
                            wAttributeNames.AddData(sAttributeName, "")
                            work.CreateThread("AttributeValue").AddData("", "")
                            mTextArea = True
                            mCloseTag = True
                            mStringTokenizer.OutOfTag = True
                            Exit While
                        Else
                            Throw New Exception(GetErrorString("属性の記述が不正です。"))
                        End If
                    ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eSLASH) Then
                        sRet &= mToken.Str
                        MoveNext()
                        If mEmptyElementShashMode Then
                            mEndTagFlag = True
                            work.AddData("True", "Empty")
                        End If
                    ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eSPACE) Then
                        MoveNext()
                    Else
                        ' A string with no name before it is kept as a value with an empty name.
                        wAttributeNames.AddData("", "")
                        work.CreateThread("AttributeValue").AddData(mToken.Str, "")
                        sRet = AddString(sRet, mToken.Str)
                        MoveNext()

                    End If
                End While
                ' A slash left after the loop marks a self-closed tag in slash mode; in the other
                ' mode it is only kept in the text.
                If Match(StringTokenizerOfHtmlClass.TokenDef.eSLASH) Then
                    sRet &= mToken.Str
                    MoveNext()
                    If mEmptyElementShashMode Then
                        mEndTagFlag = True
                        work.AddData("True", "Empty")
                    End If
                End If

                ' Only here does the tag become open: the tokenizer goes out of tag mode, and any
                ' pending script, style or no-edit flag turns on the matching tokenizer mode with
                ' SkipSpace off, so line breaks in that content are kept.
                If Match(StringTokenizerOfHtmlClass.TokenDef.eGT) _
                              Or Match(StringTokenizerOfHtmlClass.TokenDef.eVIRTUAL_TAG_END) Then

                    mTextArea = True

                    mCloseTag = True
                    mStringTokenizer.OutOfTag = True

                    If mScriptSubFlag Then
                        mScriptFlag = True
                        mStringTokenizer.InScript = True
                        mStringTokenizer.SkipSpace = False
                    End If

                    If mStyleSubFlag Then
                        mStyleFlag = True
                        mStringTokenizer.InStyle = True
                        mStringTokenizer.SkipSpace = False
                    End If

                    If mNoEditSubFlag Then
                        mNoEditFlag.Push("x")
                        mStringTokenizer.InNoEditTag = True
                        mNoEditSubFlag = False
                        mStringTokenizer.SkipSpace = False
                    End If

                    sRet = sRet & mToken.Str
                    With work
                        .AddData(sRet, "Tag")

                        ' The name and the line of the closing token are pushed together; that
                        ' line is what missing-end-tag errors report.
                        mTagStack.Push(.DataValue("TagName"))
                        mTagRowNoStack.Push(CStr(mToken.LineCount))

                        ' Only elements that can have content get a "+-" child thread, which
                        ' becomes mCurrentData so their content nests under them; empty elements
                        ' leave the current level unchanged.
                        If mEmptyElementShashMode Then
                            mEmptyElementStack.Push(mEndTagFlag)
                            If Not mEndTagFlag Then
                                mCurrentData = work.CreateThread("+-")
                            End If
                            mEndTagFlag = False
                        Else
                            If Not mDelegateisEmptyElement.Invoke(.DataValue("TagName"), mEmptyElement) Then
                                mCurrentData = work.CreateThread("+-")
                            Else
                                .AddData("True", "Empty")
                            End If
                        End If

                    End With
                Else
                    Throw New Exception(GetErrorString("タグが閉じられていません。"))
                End If

            ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eSLASH) Then
                sRet &= mToken.Str
                MoveNext()
                If Match(StringTokenizerOfHtmlClass.TokenDef.eIDENT) Then
                    With work
                        .AddData(mToken.Str, "TagName")
                        If IsVirtual Then
                            .AddData("True", "Virtual")
                        End If
                    End With

                    If mTagStack.Count = 0 Then
                        Throw New Exception(GetErrorString("開始タグがないのに終了タグがあります。"))
                    End If

                    ' The top entry is popped before any name check; the loop below then skips
                    ' entries for empty elements until one matches.
                    Dim sTagName As String = mTagStack.Pop()
                    Dim sTagRowNo As String = mTagRowNoStack.Pop()
                    Dim IsEmptyElementEnd As Boolean = False
                    If mEmptyElementShashMode Then
                        IsEmptyElementEnd = mEmptyElementStack.Pop()
                    End If

                    ' In slash mode, self-closed entries are skipped and the first other entry
                    ' must match case-insensitively; e.g. with div below a self-closed br, an end
                    ' tag div pops br, then div, and stops. Otherwise names are compared first and
                    ' only entries the delegate calls empty may be skipped. A mismatch with any
                    ' other entry is an error quoting that entry's line.
                    Do While True
                        If mEmptyElementShashMode Then
                            If IsEmptyElementEnd Then
                                If mTagStack.Count = 0 Then
                                    Throw New Exception(GetErrorString("開始タグがないのに終了タグがあります。"))
                                End If
                                sTagName = mTagStack.Pop()

                                sTagRowNo = mTagRowNoStack.Pop()

                                If mEmptyElementShashMode Then
                                    IsEmptyElementEnd = mEmptyElementStack.Pop()
                                End If

                            Else
                                If sTagName.ToUpper = mToken.Str.ToUpper Then
                                    Exit Do
                                Else
                                    Throw New Exception(GetErrorString("終了タグが不正です。" & sTagRowNo & "行のタグ「" & sTagName & "」に対する終了タグが「" & mToken.Str & "」で閉じられている。"))
                                End If
                            End If
                        Else
                            If sTagName.ToUpper = mToken.Str.ToUpper Then
                                Exit Do
                            Else
                                If mDelegateisEmptyElement.Invoke(sTagName, mEmptyElement) Then
                                    If mTagStack.Count = 0 Then
                                        Throw New Exception(GetErrorString("開始タグがないのに終了タグがあります。"))
                                    End If
                                    sTagName = mTagStack.Pop()

                                    sTagRowNo = mTagRowNoStack.Pop()

                                Else
                                    Throw New Exception(GetErrorString("終了タグが不正です。" & sTagRowNo & "行のタグ「" & sTagName & "」に対する終了タグが「" & mToken.Str & "」で閉じられている。"))

                                End If
                            End If
                        End If
                    Loop

                    ' Closing a no-edit tag pops one nesting level, and SkipSpace is turned back
                    ' on at each such end tag.
                    If mNoEditTag.ContainsKey(mToken.Str.ToUpper) Then
                        mNoEditFlag.Pop()
                        If mNoEditFlag.Count = 0 Then
                            mStringTokenizer.InNoEditTag = False
                        End If
                        mStringTokenizer.SkipSpace = True
                    End If

                    sRet = sRet & mToken.Str
                    MoveNext()
                    While Match(StringTokenizerOfHtmlClass.TokenDef.eSPACE)
                        MoveNext()
                    End While
                    ' Spaces between the name and '>' were skipped just above, so '>' or a virtual
                    ' end must come next.
                    If Match(StringTokenizerOfHtmlClass.TokenDef.eGT) _
                          Or Match(StringTokenizerOfHtmlClass.TokenDef.eVIRTUAL_TAG_END) _
                    Then
                        mTextArea = True

                        mCloseTag = True
                        mStringTokenizer.OutOfTag = True
                        sRet &= mToken.Str
                        With work
                            .AddData(sRet, "Tag")

                            ' The end-tag node lies in the matching start tag's child thread, so
                            ' three Parent steps climb from it to that thread, the start tag node
                            ' and the level that held it. In slash mode IsEmptyElementEnd is
                            ' always False once the loop exits, so the climb always happens there;
                            ' otherwise it is skipped when the delegate calls the end tag's name
                            ' empty.
                            If mEmptyElementShashMode Then
                                If Not IsEmptyElementEnd Then
                                    If work.Parent.Parent Is Nothing Then
                                        Throw New Exception(GetErrorString("終了タグがないためネストが不正です。"))
                                    End If
                                    If work.Parent.Parent.Parent Is Nothing Then
                                        Throw New Exception(GetErrorString("終了タグがないためネストが不正です。"))
                                    End If
                                    mCurrentData = work.Parent.Parent.Parent
                                    work = mCurrentData
                                End If
                            Else
                                If Not mDelegateisEmptyElement.Invoke(.DataValue("TagName"), mEmptyElement) Then
                                    If work.Parent.Parent Is Nothing Then
                                        Throw New Exception(GetErrorString("終了タグがないためネストが不正です。"))
                                    End If
                                    If work.Parent.Parent.Parent Is Nothing Then
                                        Throw New Exception(GetErrorString("終了タグがないためネストが不正です。"))
                                    End If
                                    mCurrentData = work.Parent.Parent.Parent
                                    work = mCurrentData
                                End If
                            End If
                        End With
                    Else
                        Throw New Exception(GetErrorString("終了タグが不正です。"))
                    End If
                Else
                    Throw New Exception(GetErrorString("文法が不正です。"))
                End If

            Else

                Throw New Exception(GetErrorString("文法が不正です。"))
            End If

        ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eCOMMENT) Then

            ' Comment, declaration, processing-instruction, conditional-section and inner-script
            ' tokens each become a leaf node named with a '#' marker and set mCloseTag, so a line
            ' break right after them is not stored.
            work = mCurrentData.CreateThread("")
            SetProperty(work, "#Comment")

            sRet &= mToken.Str
            mCloseTag = True

        ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eEXCLAMATION_DEC) Then '<!

            work = mCurrentData.CreateThread("")
            SetProperty(work, "#Exclamation")

            sRet &= mToken.Str  '<!
            mCloseTag = True

        ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eQUESTION_DEC) Then '<?

            work = mCurrentData.CreateThread("")
            SetProperty(work, "#Question")

            sRet &= mToken.Str  '<?
            mCloseTag = True

        ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eCONDITIONAL_SEC) Then '<![

            work = mCurrentData.CreateThread("")
            SetProperty(work, "#ConditionalSection")

            sRet &= mToken.Str  '<![
            mCloseTag = True

        ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eINNER_SCRIPT) Then

            work = mCurrentData.CreateThread("")
            SetProperty(work, "#InnerScript")

            sRet &= mToken.Str
            mCloseTag = True

        ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eSCRIPT) Then

            work = mCurrentData.CreateThread("")
            SetProperty(work, "#Script")

            sRet &= mToken.Str
            mCloseTag = True

            ' A script body token clears both parser script flags so the next SCRIPT start tag
            ' begins the sequence again.
            mScriptSubFlag = False
            mScriptFlag = False

        ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eSTYLE) Then

            work = mCurrentData.CreateThread("")
            SetProperty(work, "#Style")

            sRet &= mToken.Str
            mCloseTag = True

            ' A style body token clears both parser style flags in the same way.
            mStyleSubFlag = False
            mStyleFlag = False

        ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eTEXT) Then

            work = mCurrentData.CreateThread("")
            SetProperty(work, "#Text")

            sRet &= mToken.Str
            ' Text clears mCloseTag, so the next line break is kept as text.
            mCloseTag = False


        ElseIf Match(StringTokenizerOfHtmlClass.TokenDef.eCRLF) Then

            ' A line break straight after markup is dropped once; a second one in a row is kept as
            ' text.
            If Not mCloseTag Then

                work = mCurrentData.CreateThread("")
                SetProperty(work, "#Text")
                sRet &= mToken.Str
            Else
                mCloseTag = False
            End If
        Else

            ' Any other token kind, including EOF reaching Element, is stored as text.
            work = mCurrentData.CreateThread("")
            SetProperty(work, "#Text")
            sRet &= mToken.Str
            mCloseTag = False

        End If

        Return sRet
    End Function

    ''' <summary>
    ''' Records the current token's position and text on a leaf node, with vName as its TagName so
    ''' leaves can be told apart from elements.
    ''' </summary>
    Private Sub SetProperty(vThread As DataClass, vName As String)
        vThread.AddData(mToken.LineCount, "LineCount")
        vThread.AddData(mToken.ColumnCount, "ColumnCount")
        vThread.AddData(mToken.StartPoint, "StartPoint")
        vThread.AddData(vName, "TagName")
        vThread.AddData(mToken.Str, "Tag")
    End Sub

    ''' <summary>
    ''' Joins with a single space unless the source is empty, e.g. "" and "a" give "a", while
    ''' "&lt;p" and "id" give "&lt;p id".
    ''' </summary>
    Private Function AddString(vSource As String, vAddStr As String) As String
        Dim sRet As String
        If vSource.Length = 0 Then
            sRet = vAddStr
        Else
            sRet = vSource & " " & vAddStr
        End If
        Return sRet
    End Function

    ''' <summary>
    ''' Consumes the current token if it has the expected kind, otherwise throws a syntax error with
    ''' no message text; unlike MoveNext it never skips line breaks.
    ''' </summary>
    Private Sub XMatch(vNumber As Integer)
        If vNumber = mToken.Def Then
            mStringTokenizer.MoveNext()
            mToken = mStringTokenizer.Current
        Else
            Throw New Exception(GetErrorString(""))
        End If
    End Sub

    Private Function Match(vNumber As Integer) As Boolean
        If vNumber = mToken.Def Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Advances at least once and keeps going while CheckMoveNextCondition rejects the new token.
    ''' </summary>
    Private Sub MoveNext()
        Do
            mStringTokenizer.MoveNext()
            mToken = mStringTokenizer.Current
        Loop Until CheckMoveNextCondition()
    End Sub

    ''' <summary>
    ''' Rejects only line-break tokens, and only inside a tag while SkipSpace is on; after a '&gt;'
    ''' (mTextArea True) or with SkipSpace off, as in script, style and no-edit content, every token
    ''' is kept.
    ''' </summary>
    Private Function CheckMoveNextCondition() As Boolean
        If mTextArea Then
            Return True

        ElseIf mStringTokenizer.SkipSpace Then
            If mToken.Def = StringTokenizerOfHtmlClass.TokenDef.eCRLF Then
                Return False
            Else
                Return True
            End If

        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Cuts the quoted token to its first 200 characters and adds the current token's line and
    ''' column, so the message points at where parsing stopped rather than where the construct
    ''' began.
    ''' </summary>
    Private Function GetErrorString(vMeassage As String) As String
        Dim sToken As String
        If mToken.Str.Length > 200 Then
            sToken = Left(mToken.Str, 200)
        Else
            sToken = mToken.Str
        End If

        Return "文法エラー:" & vMeassage & "対象:" & sToken & " 行:" & CStr(mToken.LineCount) & " 列:" & CStr(mToken.ColumnCount)

    End Function
End Class

''' <summary>
''' Builds one group of WHERE conditions; conditions and nested groups are joined with the logical
''' operator in effect when each was added.
''' </summary>
Public Class SqlBlockClass
    ''' <summary>
    ''' Conditions in add order: each is either a finished "(item op value)" string or a reference
    ''' to a nested block.
    ''' </summary>
    Private mData As DataClass

    ''' <summary>
    ''' One operator per entry of mData, captured from LogicalOperator at add time; CreateWhere
    ''' never writes the operator of the entry keyed "1".
    ''' </summary>
    Private mOpeData As DataClass

    Private mLogicalOperator As String
    Public Property LogicalOperator() As String
        Get
            Dim Ret As String
            Ret = mLogicalOperator
            Return Ret
        End Get
        Set(ByVal Value As String)
            mLogicalOperator = Value
        End Set
    End Property

    Private mBlockName As String
    Public Property BlockName() As String
        Get
            Dim Ret As String
            Ret = mBlockName
            Return Ret
        End Get
        Set(ByVal Value As String)
            mBlockName = Value
        End Set
    End Property

    Private mOptionValue As String
    ''' <summary>
    ''' When set, the joined conditions are wrapped in parentheses and prefixed with it, e.g. NOT
    ''' gives NOT (...), whatever LogicalOperator is.
    ''' </summary>
    Property OptionValue As String
        Get
            Dim Ret As String
            Ret = mOptionValue
            Return Ret
        End Get
        Set(ByVal Value As String)
            mOptionValue = Value
        End Set
    End Property

    Private mRefSqlCreate As SqlCreateClass

    Sub New(vRefSqlCreate As SqlCreateClass)
        mData = New DataClass
        mOpeData = New DataClass
        mRefSqlCreate = vRefSqlCreate
    End Sub

    ''' <summary>
    ''' With no operator, vItemName is taken as a whole expression and only parenthesized. Otherwise
    ''' the value is escaped by vType through the SqlModule of the owning SqlCreateClass; an
    ''' operator containing "like" in any case, such as NOT LIKE, uses like-escaping with
    ''' vLikeFormat. Returns the block itself so calls can be chained.
    ''' </summary>
    Public Function AddOperator(vItemName As String, Optional vOperator As String = "", Optional vValue As String = "", Optional vType As SqlCreateClass.enumDataType = SqlCreateClass.enumDataType.T_STRING, Optional vLikeFormat As String = "") As SqlBlockClass
        If vOperator = "" Then
            mData.AddData("(" & vItemName & ")", "")
        Else
            Select Case vType
                Case SqlCreateClass.enumDataType.T_STRING
                    Dim vLikeRegex As New Regex("like", RegexOptions.IgnoreCase)
                    If vLikeRegex.Match(vOperator).Success Then
                        mData.AddData("(" & vItemName & " " & vOperator & " " & mRefSqlCreate.SqlModule.EscapeLike(vValue, vLikeFormat) & ")", "")
                    Else
                        mData.AddData("(" & vItemName & " " & vOperator & " " & mRefSqlCreate.SqlModule.EscapeString(vValue) & ")", "")
                    End If
                Case SqlCreateClass.enumDataType.T_NUMERIC
                    mData.AddData("(" & vItemName & " " & vOperator & " " & mRefSqlCreate.SqlModule.EscapeNumeric(vValue) & ")", "")
                Case SqlCreateClass.enumDataType.T_DATE
                    mData.AddData("(" & vItemName & " " & vOperator & " " & mRefSqlCreate.SqlModule.EscapeDateTime(vValue) & ")", "")
            End Select
        End If

        ' Recorded for every condition, the first included, so mData and mOpeData grow in step.
        mOpeData.AddData(mLogicalOperator, "")
        Return Me
    End Function

    ''' <summary>
    ''' The nested block is stored by reference and rendered only when CreateWhere runs, so later
    ''' changes to it still show up.
    ''' </summary>
    Public Sub Add(vSqlBlockClass As SqlBlockClass)
        mData.AddReference(vSqlBlockClass, "")
        mOpeData.AddData(mLogicalOperator, "")
    End Sub

    ''' <summary>
    ''' Renders nested blocks first, then joins. E.g. with LogicalOperator AND set before two adds
    ''' rendered as (a = v1) and (b = v2), the result is ((a = v1) AND (b = v2)); with an empty
    ''' operator the same entries join with one space and get no outer parentheses.
    ''' </summary>
    Public Function CreateWhere() As String
        Dim sRet As String

        Dim sBlock As String = ""

        Dim vData As New DataClass

        Dim s As String
        For Each s In mData.Key
            If mData.DataType(s) = DataClass.eDataType.Value Then
                vData.AddData(mData.DataValue(s), "")
            ElseIf mData.DataType(s) = DataClass.eDataType.Reference Then
                vData.AddData(mData.DataReference(s).CreateWhere(), "")
            End If
        Next

        ' vData and mOpeData get one entry per add in the same order, so looking up the same key
        ' pairs each condition with its operator; an empty operator leaves just a space between
        ' conditions.
        For Each s In vData.Key
            If mOpeData.DataValue(s) = "" Then
                If s = "1" Then
                    sBlock = vData.DataValue(s)
                Else
                    sBlock &= " " & vData.DataValue(s)
                End If
            Else
                If s = "1" Then
                    sBlock = vData.DataValue(s)
                Else
                    sBlock &= " " & mOpeData.DataValue(s) & " " & vData.DataValue(s)
                End If
            End If
        Next

        ' The outer parentheses depend on LogicalOperator when CreateWhere runs, not when the
        ' conditions were added.
        If mLogicalOperator = "" Then
            If mOptionValue <> "" Then
                sRet = mOptionValue & " (" & sBlock & ")"
            Else
                sRet = sBlock
            End If
        Else
            If mOptionValue <> "" Then
                sRet = mOptionValue & " (" & sBlock & ")"
            Else
                sRet = "(" & sBlock & ")"
            End If

        End If
        Return sRet

    End Function

End Class
