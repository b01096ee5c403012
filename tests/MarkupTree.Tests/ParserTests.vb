''' <summary>
''' The library's HTML and CSS tokenizers and parsers, driven as the program drives them.
''' </summary>
Public Class ParserTests

    ''' <summary>
    ''' Upper-cases the name before the lookup, so "br", "Br" and "BR" all match the upper-case keys
    ''' added in ParseHtml. The ByRef table matches the callback signature the parser takes.
    ''' </summary>
    Private Shared Function IsEmpty(vTagName As String, ByRef vEmpty As Hashtable) As Boolean
        Return vEmpty.ContainsKey(vTagName.ToUpper)
    End Function

    ''' <summary>
    ''' Turns on every token kind the document below uses: script, style, declarations, processing
    ''' instructions and conditional sections.
    ''' </summary>
    Private Shared Function ParseHtml(vText As String) As DataClass
        Dim xTokens As New StringTokenizerOfHtmlClass(vText)
        xTokens.EnableScript = True
        xTokens.EnableStyle = True
        xTokens.EnableExclamation = True
        xTokens.EnableQuestion = True
        xTokens.EnableConditionalSection = True
        Dim xEmpty As New Hashtable
        For Each xTag As String In {"BR", "IMG", "META"}
            xEmpty.Add(xTag, "")
        Next
        ' BR, IMG and META are given as empty tags, so the parser expects no end tag for them.
        Dim xParse As New ParseOfHtmlClass(xTokens, AddressOf IsEmpty, xEmpty, False)
        xParse.Entry()
        ' The parse tree's root is the "Top" thread. Children are numbered "1", "2" and so on
        ' under "+-".
        Return xParse.Data.Thread("Top")
    End Function

    <Fact>
    Public Sub HtmlPageParsesIntoNestedTree()
        Dim xTop As DataClass = ParseHtml(
            "<!DOCTYPE html>" & vbCrLf &
            "<html lang=""ja""><head><meta charset=utf-8>" & vbCrLf &
            "<style type=""text/css"">body { color: red; }</style>" & vbCrLf &
            "<script>if (a < b) { alert(""</p>""); }</script></head>" & vbCrLf &
            "<body class=""main"" id=top><!-- a comment -->" & vbCrLf &
            "<div id=""box""><p>Hello <b>world</b>!</p><br/></div></body></html>")
        ' The DOCTYPE comes first as an #Exclamation node, and html is the second top-level node.
        Assert.Equal("#Exclamation", xTop.Thread("1").DataValue("TagName"))
        Dim xHtml As DataClass = xTop.Thread("2")
        Assert.Equal("html", xHtml.DataValue("TagName"))
        ' Attribute values keep their quotes. The unquoted id=top below is stored without quotes.
        Assert.Equal("""ja""", xHtml.Thread("AttributeValue").DataValue("1"))
        With xHtml.Thread("+-").Thread("1").Thread("+-")
            ' The first child of head is meta, marked Empty because META is in the table.
            Assert.Equal("True", .Thread("1").DataValue("Empty"))
            Assert.Equal("#Style", .Thread("2").Thread("+-").Thread("1").DataValue("TagName"))
            ' Script text is kept whole. The "<" and the "</p>" inside the string do not start
            ' tags.
            Assert.Equal("if (a < b) { alert(""</p>""); }", .Thread("3").Thread("+-").Thread("1").DataValue("Tag"))
        End With
        ' Head is html's first child and body its second.
        Dim xBody As DataClass = xHtml.Thread("+-").Thread("2")
        Assert.Equal("top", xBody.Thread("AttributeValue").DataValue("2"))
        Assert.Equal("<!-- a comment -->", xBody.Thread("+-").Thread("1").DataValue("Tag"))
        Dim xP As DataClass = xBody.Thread("+-").Thread("2").Thread("+-").Thread("1")
        Assert.Equal("p", xP.DataValue("TagName"))
        Assert.Equal("world", xP.Thread("+-").Thread("2").Thread("+-").Thread("1").DataValue("Tag"))
        ' The end tag is stored as a child of p: "Hello " (1), b (2), "!" (3), then "</p>" (4).
        Assert.Equal("</p>", xP.Thread("+-").Thread("4").DataValue("Tag"))
        ' A self-closed br is the second child of div, and its Tag keeps the "/>" form.
        Assert.Equal("<br/>", xBody.Thread("+-").Thread("2").Thread("+-").Thread("2").DataValue("Tag"))
        ' A line break inside a tag is a token of its own, with its text.
        Dim xTokens As New StringTokenizerOfHtmlClass("<b" & vbLf & "id=x>")
        ' After three moves the current token is the line break inside the tag.
        For i As Integer = 1 To 3
            xTokens.MoveNext()
        Next
        ' The source holds vbLf, but the token's text reads vbCrLf.
        Assert.Equal(vbCrLf, xTokens.Current.Str)
    End Sub

    <Fact>
    Public Sub MalformedHtmlGivesTheParsersMessage()
        ' "class=" with no value raises an exception. ThrowsAny accepts any type, and only the
        ' message is checked.
        Dim xError As Exception = Assert.ThrowsAny(Of Exception)(Function() ParseHtml("<p class=>"))
        Assert.Contains("属性の値が不正です。", xError.Message)
    End Sub

    <Fact>
    Public Sub CssSheetParsesSelectorsCommentsAndAtRules()
        Dim xTokens As New StringTokenizerOfCssClass(
            "@import url(""base.css"");" & vbCrLf & "/* site */" & vbCrLf &
            "a b, a c, :focus { color: red; margin: 0 auto; }" & vbCrLf &
            "@media screen { a:hover { color: blue } }")
        xTokens.SkipComment = False
        Dim xParse As New ParseOfCssClass(xTokens, "/*ex*/", "/*/ex*/")
        xParse.AtRuleStringMode = True
        xParse.Entry()
        Dim xNodes As New List(Of DataClass)
        With xParse.Data.Thread("Top")
            ' Only thread entries are collected, so plain values held on "Top" are left out of the
            ' count.
            For Each xKey As String In .Key
                If .DataType(xKey) = DataClass.eDataType.Thread Then xNodes.Add(.Thread(xKey))
            Next
        End With
        Assert.Equal(4, xNodes.Count)
        Assert.Equal("@import", xNodes(0).DataValue("Rule"))
        Assert.Equal("/* site */", xNodes(1).DataValue("Comment"))
        With xNodes(2)
            ' SList numbers each comma group, and within a group each selector part. "a b" is
            ' group 1, where "b" is part 2.
            Assert.Equal("b", .Thread("SList").Thread("1").Thread("2").DataValue("Selector"))
            Assert.Equal("c", .Thread("SList").Thread("2").Thread("2").DataValue("Selector"))
            Assert.Equal(":focus", .Thread("SList").Thread("3").Thread("1").DataValue("Selector"))
            ' The second property is margin. Its value keeps the inner space, as "0 auto".
            Assert.Equal("0 auto", .Thread("Property").ThreadOfNumber(2).DataValue("Value"))
        End With
        Assert.Equal("@media", xNodes(3).DataValue("Rule"))
        ' The block of @media holds its own rule, whose first thread is a #Selector node.
        Assert.Equal("#Selector", xNodes(3).Thread("Block").ThreadOfNumber(1).DataValue("TagName"))

        Dim xBad As New ParseOfCssClass(New StringTokenizerOfCssClass("a color: red; }"), "/*ex*/", "/*/ex*/")
        ' A selector with no "{" after it makes Entry throw with the parser's message.
        Assert.Contains("セレクタの後に{がありません。", Assert.ThrowsAny(Of Exception)(Function() xBad.Entry()).Message)
    End Sub

End Class
