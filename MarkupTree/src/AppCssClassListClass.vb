' Walks a parsed markup tree, finds CSS from LINK tags whose href ends in "css" and from STYLE tag
' text, parses that CSS and collects class names that follow a given prefix into Data.
' GetCssClassList stores the prefix and starts the recursive tree walk. Each CSS source goes
' through AddCss, whose parse tree GetClassListSub walks: at-rules go to AtRuleNodeProc, which
' follows @import into further files or URLs, and selectors go to SelectorNodeProc, which records
' class names. mCssFilePath holds the source currently being parsed, pushed before and popped
' after each load, so that @import paths resolve against its top. Results pile up across calls
' until Clear.
Imports MarkupTree.ModuleMain
Imports MarkupTreeLib.BelvoRo.VB
Imports Sgry
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions

Public Class AppCssClassListClass
    '----------------------------------------------------------------------
    'プロパティ変数
    '----------------------------------------------------------------------
    Private mData As DataClass
    ''' <summary>
    ''' Supplies OpenFilePath, the markup file that relative links and STYLE text are resolved
    ''' against, and Msg, which takes the status bar messages.
    ''' </summary>
    Private mApp As AppApplicationInterface
    Private mCssFilePath As New Stack
    ''' <summary>
    ''' Set by GetCssClassList and read by SelectorNodeProc as the marker written just before a
    ''' class name.
    ''' </summary>
    Private mPrefix As String

    ''' <summary>
    ''' Keys are the collected class names, or space-joined groups of them, and each key's "Text"
    ''' holds the same string.
    ''' </summary>
    Public ReadOnly Property Data() As DataClass
        Get
            Return (mData)
        End Get
    End Property

    '----------------------------------------------------------------------
    'クラス初期化
    '----------------------------------------------------------------------
    Sub New(ByVal vApp As AppApplicationInterface)
        mData = New DataClass
        mApp = vApp
    End Sub

    '----------------------------------------------------------------------
    'クラスのクリア
    '----------------------------------------------------------------------
    Sub Clear()
        ' mPrefix is left as it was, and GetCssClassList sets it again before any new walk.
        mData.Clear()
        mCssFilePath.Clear()
    End Sub

    '----------------------------------------------------------------------
    'CSSクラス一覧を作成
    '----------------------------------------------------------------------
    Sub GetCssClassList(ByRef vData As DataClass, vPrefix As String)
        ' The prefix must be set before the walk, because every CSS source found during it is
        ' scanned with this value.
        mPrefix = vPrefix
        GetCssClassListSub(vData)
    End Sub
    Sub GetCssClassListSub(ByRef vData As DataClass)
        Dim wData, wData2 As DataClass
        Dim wKey, wAbsolutePath As String
        Dim wFilePath As DataClass

        With vData
            If .Exists("TagType") Then
                '----------------------------------------------------------------------
                'タグノードの場合
                '----------------------------------------------------------------------
                wData = .Thread("TagType")
                If wData.Thread("txtTag").DataValue("Text").ToUpper = "LINK" Then
                    If wData.Exists("grdMarkupProperty") Then
                        ' Each row of the attribute grid holds the attribute name in column "0"
                        ' and its value in column "1".
                        wFilePath = wData.Thread("grdMarkupProperty").Thread("List")
                        For Each wKey In wFilePath.Key
                            wData2 = wFilePath.Thread(wKey)
                            ' Rows with an empty name or an empty value are skipped; "And"
                            ' evaluates both sides.
                            If wData2.DataValue("0").Length > 0 And wData2.DataValue("1").Length > 0 Then
                                ' Only the last three characters are tested, ignoring case, so
                                ' "main.CSS" qualifies.
                                If wData2.DataValue("0").ToUpper = "HREF" AndAlso Right(wData2.DataValue("1"), 3).ToUpper = "CSS" Then
                                    If Regex.Match(wData2.DataValue("1"), "^http").Success Then
                                        ' The URL is pushed so that @import rules inside the
                                        ' downloaded CSS resolve against it.
                                        mCssFilePath.Push(wData2.DataValue("1"))
                                        ' Any failure, whether network or parse setup, is reported
                                        ' as "not found", because AddFileOfUrl returns the
                                        ' exception text.
                                        If AddFileOfUrl(wData2.DataValue("1")) <> "" Then
                                            mApp.Msg.MessageOut(wData2.DataValue("1") & "が見つかりません。", "SBar", "")
                                        End If
                                        mCssFilePath.Pop()
                                    Else
                                        ' A root-relative href such as "/css/a.css" is searched
                                        ' for by climbing the directories; other hrefs go to
                                        ' GetAbsolutePath with the open file as base.
                                        If Regex.Match(wData2.DataValue("1"), "^\/").Success Then
                                            wAbsolutePath = SearchAbsolutePath(wData2.DataValue("1"), mApp.OpenFilePath)
                                        Else
                                            wAbsolutePath = GetAbsolutePath(wData2.DataValue("1"), mApp.OpenFilePath)
                                        End If
                                        If File.Exists(wAbsolutePath) Then
                                            mCssFilePath.Push(wAbsolutePath)
                                            AddFile(wAbsolutePath)
                                            mCssFilePath.Pop()
                                        ElseIf wAbsolutePath = "" Then
                                            mApp.Msg.MessageOut(wData2.DataValue("1") & "が見つかりません。", "SBar", "")
                                        Else
                                            mApp.Msg.MessageOut(wAbsolutePath & "が見つかりません。", "SBar", "")
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            ElseIf .Exists("StyleType") Then
                '----------------------------------------------------------------------
                'STYLEタグからCSSを取得
                '----------------------------------------------------------------------
                wData = .Thread("StyleType")
                ' STYLE text has no file of its own, so imports inside it resolve against the open
                ' markup file.
                mCssFilePath.Push(mApp.OpenFilePath)
                AddCss(wData.Thread("txtStyle").DataValue("Text"))
                mCssFilePath.Pop()
            End If

            '----------------------------------------------------------------------
            '子ノードの一覧を作成
            '----------------------------------------------------------------------
            For Each wKey In .Key
                ' The pattern is not anchored, so any key containing one of these words qualifies,
                ' but only if it holds a sub-tree.
                If Regex.Match(wKey, "HtmlTag.*|VirtualTag.*|HtmlText.*|Comment.*|InnerScript.*|Script.*|Style.*|Exclamation.*|Question.*|ConditionalSection.*|Top").Success And .DataType(wKey) = DataClass.eDataType.Thread Then
                    GetCssClassListSub(.Thread(wKey))
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Appends the root-relative path to the base's directory and retries one level up until the
    ''' file exists. For base "C:\site\a\index.html" and "/css/x.css" it tries
    ''' "C:\site\a\css\x.css", then "C:\site\css\x.css", and so on upward.
    ''' </summary>
    Private Function SearchAbsolutePath(vPath As String, vBaseFile As String) As String
        If vBaseFile = "" Then Return ("")
        Dim wBasePath As String
        Dim wPath As String

        wBasePath = Path.GetDirectoryName(vBaseFile)
        ' GetDirectoryName gives Nothing at a root, which ends the search without a match.
        If wBasePath Is Nothing Then Return ("")
        wPath = wBasePath & vPath.Replace("/", "\")
        If File.Exists(wPath) Then Return (wPath)
        ' Trailing periods are stripped before the stop test, which ends the climb at a bare
        ' backslash or at a drive such as "C:".
        wBasePath = Regex.Replace(wBasePath, "\.+$", "")
        If wBasePath = "\" Or Regex.Match(wBasePath, ".+:$").Success Then Return ""
        ' The directory itself is passed as the next base, so GetDirectoryName yields its parent.
        Return (SearchAbsolutePath(vPath, wBasePath))
    End Function

    Private Sub AddFile(vFileName As String)
        Dim wF As FileStreamClass

        wF = New FileStreamClass
        ' The encoding is detected from the file before it is read, and element 0 of Data is used
        ' as the whole text.
        wF.Encoding = EncodingAnalyzer.Analyze(vFileName)
        wF.ReadToEnd(vFileName)
        AddCss(CStr(wF.Data(0)), vFileName)
    End Sub

    ''' <summary>
    ''' Returns an empty string on success and the exception message on any failure, including a
    ''' parse setup error thrown inside AddCss.
    ''' </summary>
    Private Function AddFileOfUrl(vUrl As String) As String
        Dim wClient As WebClient
        Dim wBuffer As Byte()
        Dim wString As String

        wClient = New WebClient
        Try
            wBuffer = wClient.DownloadData(vUrl)
            wClient.Dispose()
            ' The encoding is guessed from the downloaded bytes rather than from response headers.
            wString = EncodingAnalyzer.Analyze(wBuffer).GetString(wBuffer)
            AddCss(wString, vUrl)
            Return ("")
        Catch ex As Exception
            If Not wClient Is Nothing Then wClient.Dispose()
            Return (ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' vFileName only shapes the error message; empty means the text came from a STYLE tag.
    ''' </summary>
    Private Sub AddCss(vString As String, Optional vFileName As String = "")
        Dim wTokenizer As StringTokenizerOfCssClass
        Dim wParse As ParseOfCssClass
        Dim wSuccess As Boolean

        wTokenizer = New StringTokenizerOfCssClass(vString)
        ' Comments are kept as tokens because GetClassListSub descends into #Comment and
        ' #Exclusion nodes to find rules inside them.
        wTokenizer.SkipComment = False
        With gConfig.Thread("Home").Thread("Css").Thread("CssType")
            ' The exclusion start and end markers come from the global configuration under
            ' Home/Css/CssType.
            wParse = New ParseOfCssClass(wTokenizer, .Thread("txtCssExclusionStartString").DataValue("Text"), .Thread("txtCssExclusionEndString").DataValue("Text"))
        End With
        Try
            wParse.AtRuleStringMode = True
            wParse.Entry()
            wSuccess = True
        Catch ex As Exception
            If vFileName <> "" Then
                mApp.Msg.MessageOut("CSSの読み込みで文法エラーが発生しました。(" & Path.GetFileName(vFileName) & ")", "SBar", "")
            Else
                mApp.Msg.MessageOut("STYLEタグのCSSで文法エラーが発生しました。", "SBar", "")
            End If
            wSuccess = False
        End Try
        ' A source with a syntax error adds no classes at all, and neither do its @imports, since
        ' GetClassList is never reached.
        If wSuccess Then GetClassList(wParse.Data)
    End Sub


    Private Sub GetClassList(vData As DataClass)
        GetClassListSub(vData)
    End Sub


    '----------------------------------------------------------------------
    'ノードを解析してクラスリストを作成する
    '----------------------------------------------------------------------
    Private Sub GetClassListSub(vData As DataClass)
        With vData
            If .Exists("TagName") Then
                '----------------------------------------------------------------------
                'At-Rule / Selector ノードの場合
                '----------------------------------------------------------------------
                Select Case .DataValue("TagName")
                    Case "#AtRule"
                        AtRuleNodeProc(vData)
                    Case "#Selector"
                        SelectorNodeProc(vData)
                End Select
            End If

            '----------------------------------------------------------------------
            '子ノードの一覧
            '----------------------------------------------------------------------
            For Each wKey As String In .Key
                If .DataType(wKey) = DataClass.eDataType.Thread Then
                    With .Thread(wKey)
                        If .Exists("TagName") Then
                            Select Case .DataValue("TagName")
                                ' Only structural nodes are descended into; anything else, such as
                                ' declarations, is never visited.
                                Case "#Top", "#AtRule", "#Selector", "#Comment", "#Exclusion"
                                    GetClassListSub(vData.Thread(wKey))
                            End Select
                        End If
                    End With
                End If
            Next
        End With
    End Sub

    '----------------------------------------------------------------------
    'AtRuleノードの処理
    '----------------------------------------------------------------------
    Private Sub AtRuleNodeProc(vData As DataClass)
        With vData
            Select Case .DataValue("Rule").ToUpper
                Case "@IMPORT"
                    Dim wValue As String
                    ' Takes the text between double quotes, so @import "base.css"; yields
                    ' base.css.
                    wValue = MarkupTreeLib.BelvoRo.VB.CommonLibClass.GetStringWithRegEx(.DataValue("Value"), """(.+)""", RegexOptions.None)
                    If Regex.Match(wValue, "\.css$", RegexOptions.IgnoreCase).Success Then
                        ' A local lookup happens only when both the import and the file containing
                        ' it are non-http.
                        If Not Regex.Match(wValue, "^http", RegexOptions.IgnoreCase).Success AndAlso Not Regex.Match(CStr(mCssFilePath.Peek()), "^http", RegexOptions.IgnoreCase).Success Then
                            Dim wSearchPath As String
                            ' Separators are turned into backslashes so the result can be checked
                            ' with File.Exists.
                            wSearchPath = GetAbsolutePath(wValue, CStr(mCssFilePath.Peek())).Replace("/", "\")
                            If File.Exists(wSearchPath) Then
                                'パスからファイル取得
                                mCssFilePath.Push(wSearchPath)
                                AddFile(wSearchPath)
                                mCssFilePath.Pop()
                            Else
                                mApp.Msg.MessageOut(wSearchPath & "が見つかりません。", "SBar", "")
                            End If
                        Else
                            ' Reached when either the import or its containing source is a URL;
                            ' the path is resolved against the current source and then downloaded.
                            Dim wSearchPath As String
                            wSearchPath = GetAbsolutePath(wValue, CStr(mCssFilePath.Peek()))
                            mCssFilePath.Push(wSearchPath)
                            If AddFileOfUrl(wSearchPath) <> "" Then
                                mApp.Msg.MessageOut(wSearchPath & "が見つかりません。", "SBar", "")
                            End If
                            mCssFilePath.Pop()
                        End If
                    End If
            End Select
        End With
    End Sub

    '----------------------------------------------------------------------
    'Selectorノードの処理
    '----------------------------------------------------------------------
    Private Sub SelectorNodeProc(vData As DataClass)
        Dim wPrefix As String
        Dim wData As DataClass
        Dim wMatches As MatchCollection
        Dim wClass As List(Of String)

        ' Escaping lets a prefix such as "." be used both literally and inside the negated
        ' character class.
        wPrefix = Regex.Escape(mPrefix)
        wData = vData.Thread("SList")
        For Each wKey2 As String In wData.Key
            With wData.Thread(wKey2)
                For Each wKey As String In .Key
                    ' Captures the run after each prefix up to the next prefix, whitespace, ":",
                    ' "[", "+", ">", "," or "#".
                    wMatches = Regex.Matches(.Thread(wKey).DataValue("Selector"), wPrefix & "([^" & wPrefix & "\s:\[\+>,#]+)", RegexOptions.None)
                    ' The list is reset for each selector, so groups never span two selectors.
                    wClass = New List(Of String)
                    For Each wMatch As Match In wMatches
                        If wMatch.Groups.Count >= 2 Then
                            For Each wCapture As Capture In wMatch.Groups(1).Captures
                                wClass.Add(wCapture.Value)
                                ' A key is added after each capture. With prefix "." and selector
                                ' "div.btn.primary:hover", the keys become "btn" and then "btn
                                ' primary".
                                mData.CreateThread(Join(wClass.ToArray, " ")).AddData(Join(wClass.ToArray, " "), "Text")
                            Next
                        End If
                    Next
                Next
            End With
        Next
    End Sub
End Class
