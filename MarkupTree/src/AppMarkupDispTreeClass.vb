' Builds and maintains a tree view of a parsed markup document, and mirrors each tree node into
' the settings DataClass mSetting under the node's full key path, so editing panels can read the
' node's data back later. DispTree walks the parsed DataClass recursively, creates nodes through
' DispTreeSub1, and stores tag names, attribute rows and text for each node in mSetting.
' DispTreeBeforeProc must run before each pass, because it creates the added-node list and loads
' the attribute display rules that the pass uses. Element captions are built from those rules by
' GetAttributeFromDataClass or GetAttributeFromDataGrid, which both use GetAttributeSub.
' UpdateTreeNodeText refreshes one node from the form's edit controls, and UpdateAllTreeNodeText
' rebuilds the captions and colors of a subtree from the stored data. All colors come from the
' active setting type through GetColorInSettingType.
Imports MarkupTreeLib.BelvoRo.VB
Imports System.IO
Imports System.Text.RegularExpressions

Public Class AppMarkupDispTreeClass
    Inherits AppBaseDispTreeClass

    ''' <summary>
    ''' Application object that supplies node-text filtering, special-character decoding,
    ''' setting-type lookup, the tree display length and the open file path.
    ''' </summary>
    Dim mApp As AppMarkupApplicationClass
    ''' <summary>
    ''' Attribute display rules. Each key is an upper-cased attribute name or "*", and each value is
    ''' a regular expression tested against the tag name to decide whether that attribute appears in
    ''' an element's caption. SetDispAttributeList refills it.
    ''' </summary>
    Dim mDispAttribute As Hashtable = New Hashtable

    ''' <summary>
    ''' Nodes created during one DispTree pass that sit at the same level as the first node that
    ''' pass created. DispTreeBeforeProc replaces it with a new list, and DispTree and DispTreeSub1
    ''' append to it.
    ''' </summary>
    Dim mListOfNodeAddedByDispTree As ArrayList
    ''' <summary>
    ''' Last element node created by the element branch of DispTree. The recursive call for that
    ''' element then meets the element's AttributeName block, which writes the attribute rows and
    ''' the caption onto this node, so the field must be set before that recursion.
    ''' </summary>
    Dim mTagNode As TreeNode

    ''' <summary>
    ''' Only stores the collaborators. No tree or settings work happens until DispTreeBeforeProc and
    ''' DispTree are called.
    ''' </summary>
    Sub New(vForm As Form, ByVal vApplication As AppMarkupApplicationClass, ByVal vTreeCtrl As TreeAndPanelContorlClass,
             ByVal vMsg As MessageControlClass, ByVal vSetting As DataClass)
        MyBase.New()
        mForm = vForm
        mApp = vApplication
        mTreeCtrl = vTreeCtrl
        mMsg = vMsg
        mSetting = vSetting
    End Sub

    Public Overrides ReadOnly Property DispAttribute() As Hashtable
        Get
            Return mDispAttribute
        End Get
    End Property

    ''' <summary>
    ''' Prepares a display pass. It gives DispTree a fresh list to append to, reloads the attribute
    ''' rules from the current setting type, and refreshes the display length, in that order, before
    ''' any node is built.
    ''' </summary>
    Overrides Sub DispTreeBeforeProc()
        mListOfNodeAddedByDispTree = New ArrayList
        SetDispAttributeList()
        mApp.SetTreeDispLength()
    End Sub

    ''' <summary>
    ''' Overload with an empty body. All preparation for this class is done by the parameterless
    ''' overload.
    ''' </summary>
    Overrides Sub DispTreeBeforeProc(vParseData As DataClass, ByVal vCurrentTreeNode As TreeNode, ByVal vTreeView As TreeView,
                                vAddMode As AppDispTreeInterface.AddMode, Optional vFileName As String = "")
    End Sub

    Overrides Sub ReIndex(Optional vNode As TreeNode = Nothing)
    End Sub

    ''' <summary>
    ''' Recursive walk of one level of parsed data. Each thread child of vData is dispatched by its
    ''' Name, by a closing-tag check, or by its TagName, and is turned into tree nodes under
    ''' vTreeNodes plus matching settings data. When vIndex is -1, nodes are appended. Otherwise
    ''' they are inserted starting at vIndex, and the running position is carried in
    ''' xHtmlTagNodeIndex. The function returns the first node created at this level, or the node a
    ''' nested "Top"/"+-" call returned first.
    ''' </summary>
    Overrides Function DispTree(ByRef vFileName As String, ByRef vData As DataClass, ByRef vTreeNodes As TreeNodeCollection,
                                ByRef vTreeNode As TreeNode, vFirstFlag As Boolean, Optional ByRef vIndex As Integer = -1) As TreeNode
        Dim xWkNode As TreeNode = Nothing
        Dim xTagName As DataClass
        Dim xHtmlTagNode As TreeNode = Nothing
        ' Copy of the insert position, passed ByRef to DispTreeSub1 and to the first nested call.
        ' Each inserted node moves it one place forward, so consecutive inserts keep their
        ' document order.
        Dim xHtmlTagNodeIndex = vIndex

        For Each xBlockKey As String In vData.Key
            ' Plain values in vData, such as Tag, TagName, LineCount, Virtual or Empty, are read
            ' only through their parent thread and never create nodes themselves.
            If vData.DataType(xBlockKey) = DataClass.eDataType.Thread Then
                '1000行の読み込み毎に、コントロールにデータを送る。
                If vData.Thread(xBlockKey).Exists("LineCount") = True Then
                    Dim LineCount As Integer = vData.Thread(xBlockKey).DataValue("LineCount")
                    ' Progress is reported only on exact multiples. LineCount 3000 sends 3000 to
                    ' the progress control, while 3001 sends nothing. A LineCount of 0 also
                    ' satisfies Mod 1000 = 0.
                    If LineCount Mod 1000 = 0 Then
                        mMsg.SetCountValue("プログレスバー", LineCount)
                        ' Lets the form repaint and handle input during a long load on the UI
                        ' thread.
                        Application.DoEvents()
                    End If
                End If
                ' Cases are tested in order: the block names "Top", "+-", "AttributeName" and
                ' "AttributeValue" take precedence over the Tag and TagName checks below.
                Select Case True
                    Case vData.Thread(xBlockKey).Name = "Top"
                        ' A non-empty file name means a whole file is being opened. A Top node is
                        ' added, named after the file, and it also sets the window title. Without
                        ' a file name, the block is expanded in place into vTreeNodes.
                        If vFileName.Length > 0 Then
                            'ファイルを開いた時の処理
                            'トップノード追加
                            xWkNode = mTreeCtrl.AddNode(vTreeNodes, "Top", Path.GetFileName(vFileName), "Top")
                            mForm.Text = vFileName & " - MarkupTree"
                            xWkNode.ForeColor = GetColorInSettingType("ツリーのトップノード")

                            ' The first node created at this level becomes the return value. Later
                            ' nodes at the same level are collected in mListOfNodeAddedByDispTree.
                            If xHtmlTagNode Is Nothing Then
                                xHtmlTagNode = xWkNode
                            ElseIf xHtmlTagNode.Level = xWkNode.Level Then
                                'トップノードのレベルと追加ノードのレベルが一致する時、リストに追加ノードを保存する。
                                mListOfNodeAddedByDispTree.Add(xWkNode)
                            End If
                            ' Creates the settings thread for the Top node's path, with a TopType
                            ' entry, before the children are built beneath it.
                            mSetting.CreateThreadOfPath(
                            mTreeCtrl.GetFullPathOfKey(xWkNode), DataClass.eKeyType.Name).CreateThread("TopType")
                            ' Children go under the Top node in append mode, because vIndex is
                            ' left at its default of -1.
                            xWkNode = DispTree(vFileName, vData.Thread(xBlockKey), xWkNode.Nodes, xWkNode, False)
                        Else
                            ' Only the first nested call receives the insert position, so its
                            ' nodes are inserted at xHtmlTagNodeIndex and advance it. Later calls
                            ' take the default -1 and append. Their first node is compared by
                            ' level with the first node of this level.
                            If xHtmlTagNode Is Nothing Then
                                'このパスの時は、＋－なので、xHtmlTagNode=nullの時、新規作成を行う。
                                xWkNode = DispTree(vFileName, vData.Thread(xBlockKey), vTreeNodes, xWkNode, True, xHtmlTagNodeIndex)
                                xHtmlTagNode = xWkNode
                            Else
                                xWkNode = DispTree(vFileName, vData.Thread(xBlockKey), vTreeNodes, xWkNode, True)
                                'レベルの比較を行う。
                                If xHtmlTagNode.Level = xWkNode.Level Then
                                    mListOfNodeAddedByDispTree.Add(xWkNode)
                                End If
                            End If
                        End If
                    ' A "+-" block is expanded into the same collection rather than under a new
                    ' node. It shares the first-node and insert-position handling with the
                    ' file-less "Top" branch.
                    Case vData.Thread(xBlockKey).Name = "+-"
                        If xHtmlTagNode Is Nothing Then
                            'このパスの時は、＋－なので、xHtmlTagNode=nullの時、新規作成を行う。
                            xWkNode = DispTree(vFileName, vData.Thread(xBlockKey), vTreeNodes, xWkNode, False, xHtmlTagNodeIndex)
                            xHtmlTagNode = xWkNode
                        Else
                            xWkNode = DispTree(vFileName, vData.Thread(xBlockKey), vTreeNodes, xWkNode, False)
                        End If
                    ' Runs inside the recursive call for an element. vData is the element's own
                    ' thread, and mTagNode is the node the element branch just created, so the
                    ' attribute rows belong to that node.
                    Case vData.Thread(xBlockKey).Name = "AttributeName"
                        '※※※AttributeName のテキスト変換時に、htmlspecialcharsdecodeの処理は行わない。
                        'それは、ダブルコーテーション等が、特殊文字であってはならないから。
                        Dim strAttributeName As String
                        Dim i2 As Integer
                        ' mTagNode, not xWkNode, is used, because at this recursion level xWkNode
                        ' does not yet hold the element's node.
                        xWkNode = mTagNode
                        ' vData.Exists("Virtual") tests the element thread. It picks between
                        ' VirtualTagType and TagType, which must match the name the element branch
                        ' used for txtTag, because GetAttributeFromDataClass reads txtTag two
                        ' levels above List.
                        If vData.Exists("Virtual") Then
                            strAttributeName = "VirtualTagType"
                            xWkNode.ForeColor = GetColorInSettingType("ツリーの仮想要素ノード")
                        Else
                            strAttributeName = "TagType"
                            xWkNode.ForeColor = GetColorInSettingType("ツリーの要素ノード")
                        End If
                        ' Settings path: node path → TagType or VirtualTagType →
                        ' grdMarkupProperty, marked as a DataGridView. Its List thread holds one
                        ' numbered row per attribute.
                        xTagName = mSetting.CreateThreadOfPath(
                        mTreeCtrl.GetFullPathOfKey(xWkNode), DataClass.eKeyType.Name).CreateThread(
                                        strAttributeName).CreateThread("grdMarkupProperty")
                        xTagName.AddData("DataGridView", "Type")
                        Dim xAttributeValue As DataClass
                        xAttributeValue = vData.Thread(xBlockKey)
                        i2 = 0
                        xTagName = xTagName.CreateThread("List")
                        i2 = 0
                        ' Attribute names and values are paired by key. Each key of the
                        ' AttributeName thread is looked up in the sibling AttributeValue thread,
                        ' and rows are numbered 0, 1, 2 in name order. Column "0" holds the name,
                        ' "1" the decoded value, and "2" the empty-quotes flag.
                        For Each strValueName As String In xAttributeValue.Key
                            xTagName.CreateThread(i2).AddData(xAttributeValue.DataValue(strValueName), "0")
                            'HTMLデコードは、設定から行う。
                            '設定は、マウス右クリックで作成する画面で、設定する。
                            Dim strValueValue = Regex.Replace(vData.Thread("AttributeValue").DataValue(strValueName), "^""|""$", "")
                            xTagName.Thread(CType(i2, String)).AddData(
                                    mApp.HtmlSpecialCharsDecode(strValueValue,
                                    mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(xWkNode)), "属性値"), "1")

                            ' The flag is "True" only when the raw value is exactly two double
                            ' quotes. GetAttributeSub later writes such an attribute as name=""
                            ' whatever column "1" holds.
                            If vData.Thread("AttributeValue").DataValue(strValueName) = """""" Then
                                xTagName.Thread(CType(i2, String)).AddData("True", "2")
                            Else
                                xTagName.Thread(CType(i2, String)).AddData("False", "2")
                            End If

                            ' A collapse attribute whose value is true collapses only this node,
                            ' because ignoreChildren is True. A value of false collapses the node
                            ' and all its descendants. Any other value leaves the node unchanged.
                            ' The value is compared after the quotes are stripped.
                            If vData.Thread("AttributeName").DataValue(strValueName).ToLower() = "collapse" Then
                                If strValueValue.ToLower = "true" Then
                                    xWkNode.Collapse(True)
                                ElseIf strValueValue.ToLower = "false" Then
                                    xWkNode.Collapse(False)
                                End If
                            End If
                            i2 = i2 + 1
                        Next
                        ' The caption is rebuilt from all rows at once, so it reflects only the
                        ' attributes that the mDispAttribute rules admit for this tag.
                        xWkNode.Text = mApp.FilterNodeText(GetAttributeFromDataClass(xTagName))
                        xAttributeValue = Nothing
                    ' AttributeValue blocks create nothing here, because the AttributeName case
                    ' reads them through vData. Closing tags, whose Tag starts with "</", are
                    ' skipped by the next case for the same reason.
                    Case vData.Thread(xBlockKey).Name = "AttributeValue"
                        'このパス時は、処理を何も行わない。
                    Case Regex.Match(vData.Thread(xBlockKey).DataValue("Tag"), "^</").Success
                        'このパス時は、処理を何も行わない。
                    Case Else
                        ' Text reuses xWkNode when it already holds a node, for example one
                        ' returned by a preceding "Top" or "+-" block, and creates an HtmlText
                        ' node only when xWkNode is Nothing.
                        If vData.Thread(xBlockKey).DataValue("TagName") = "#Text" Then
                            With mTreeCtrl
                                If xWkNode Is Nothing Then
                                    DispTreeSub1(vTreeNodes, vIndex, "HtmlText", xWkNode, "", xHtmlTagNodeIndex, xHtmlTagNode)
                                End If
                                xTagName = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(xWkNode), DataClass.eKeyType.Name).
                                        CreateThread("TextType").CreateThread("txtText")
                                xTagName.AddData("TextBox", "Type")
                                Dim strText As String = vData.Thread(xBlockKey).DataValue("Tag")
                                ' The raw tag text is replaced by its decoded form, according to
                                ' the node's text setting. The decoded string is what both the
                                ' text box data and the caption receive.
                                strText = mApp.HtmlSpecialCharsDecode(vData.Thread(xBlockKey).DataValue("Tag"),
                                        mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(xWkNode)), "テキスト")
                                xTagName.AddData(strText, "Text")
                                xWkNode.Text = mApp.FilterNodeText(strText)
                                xWkNode.ForeColor = GetColorInSettingType("ツリーのテキストノード")
                                ' Clearing xWkNode makes the next sibling create its own node
                                ' instead of writing onto this one.
                                xWkNode = Nothing
                            End With
                        ElseIf vData.Thread(xBlockKey).DataValue("TagName") = "#Comment" Then
                            With mTreeCtrl
                                ' Keeps only the body between the comment delimiters. For example,
                                ' "<!-- note -->" yields " note ", with its spaces kept. The
                                ' greedy group spans line breaks.
                                Dim strComment As String = CommonLibClass.GetStringWithRegEx(
                                            vData.Thread(xBlockKey).DataValue("Tag"), "^<!--((?:.|\n)*)-->$", RegexOptions.None)
                                ' DispTreeSub1 sets xWkNode ByRef, so the settings path on the
                                ' next line refers to the newly created Comment node.
                                DispTreeSub1(vTreeNodes, vIndex, "Comment", xWkNode, strComment, xHtmlTagNodeIndex, xHtmlTagNode)
                                xTagName = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(xWkNode), DataClass.eKeyType.Name).
                                        CreateThread("CommentType").CreateThread("txtComment")
                                xTagName.AddData("TextBox", "Type")
                                xTagName.AddData(strComment, "Text")
                                xWkNode.ForeColor = GetColorInSettingType("ツリーのコメントノード")
                                xWkNode = Nothing
                            End With
                        ElseIf vData.Thread(xBlockKey).DataValue("TagName") = "#Exclamation" Then
                            With mTreeCtrl
                                ' Keeps everything between "<!" and the final ">". For example,
                                ' "<!DOCTYPE html>" yields "DOCTYPE html".
                                Dim strExclamation As String = CommonLibClass.GetStringWithRegEx(
                                            vData.Thread(xBlockKey).DataValue("Tag"), "^<!((?:.|\n)*)>$", RegexOptions.None)
                                DispTreeSub1(vTreeNodes, vIndex, "Exclamation", xWkNode, strExclamation, xHtmlTagNodeIndex, xHtmlTagNode)
                                xTagName = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(xWkNode), DataClass.eKeyType.Name).
                                        CreateThread("ExclamationType").CreateThread("txtExclamation")
                                xTagName.AddData("TextBox", "Type")
                                xTagName.AddData(strExclamation, "Text")
                                xWkNode.ForeColor = GetColorInSettingType("ツリーの!宣言ノード")
                                xWkNode = Nothing
                            End With
                        ElseIf vData.Thread(xBlockKey).DataValue("TagName") = "#Question" Then
                            With mTreeCtrl
                                ' Keeps the text between "<?" and the final "?>". For example,
                                ' "<?xml version="1.0"?>" yields xml version="1.0".
                                Dim strQuestion As String = CommonLibClass.GetStringWithRegEx(
                                            vData.Thread(xBlockKey).DataValue("Tag"), "^<\?((?:.|\n)*)\?>$", RegexOptions.None)
                                DispTreeSub1(vTreeNodes, vIndex, "Question", xWkNode, strQuestion, xHtmlTagNodeIndex, xHtmlTagNode)
                                xTagName = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(xWkNode), DataClass.eKeyType.Name).
                                        CreateThread("QuestionType").CreateThread("txtQuestion")
                                xTagName.AddData("TextBox", "Type")
                                xTagName.AddData(strQuestion, "Text")
                                xWkNode.ForeColor = GetColorInSettingType("ツリーの?宣言ノード")
                                xWkNode = Nothing
                            End With
                        ElseIf vData.Thread(xBlockKey).DataValue("TagName") = "#ConditionalSection" Then
                            With mTreeCtrl
                                ' The lazy group stops at the first "]>" that lets the pattern
                                ' reach the end of the string. The captured text excludes the
                                ' "<![" opener.
                                Dim strConditionalSection As String = CommonLibClass.GetStringWithRegEx(
                                            vData.Thread(xBlockKey).DataValue("Tag"), "^<!\[((?:.|\n)*?)\]>$", RegexOptions.None)
                                DispTreeSub1(vTreeNodes, vIndex, "ConditionalSection", xWkNode, strConditionalSection, xHtmlTagNodeIndex, xHtmlTagNode)
                                xTagName = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(xWkNode), DataClass.eKeyType.Name).
                                        CreateThread("ConditionalSectionType").CreateThread("txtConditionalSection")
                                xTagName.AddData("TextBox", "Type")
                                xTagName.AddData(strConditionalSection, "Text")
                                xWkNode.ForeColor = GetColorInSettingType("ツリーの条件セクションノード")
                                xWkNode = Nothing
                            End With
                        ElseIf vData.Thread(xBlockKey).DataValue("TagName") = "#InnerScript" Then
                            With mTreeCtrl
                                Dim strInnerScript As String
                                strInnerScript = ""
                                ' The PHP-style form "<?...?>" is tested before the ASP-style
                                ' "<%...%>". The matched kind is shown on the form's label and
                                ' saved with the node, so UpdateTreeNodeText and the panel see it
                                ' later. If neither pattern matches, the node gets empty text.
                                If Regex.Match(vData.Thread(xBlockKey).DataValue("Tag"), "<\?(?:.|\n)*\?>").Success = True Then
                                    mForm.lblInnerScript.Text = "PHP"
                                    strInnerScript = CommonLibClass.GetStringWithRegEx(
                                            vData.Thread(xBlockKey).DataValue("Tag"), "<\?((?:.|\n)*)\?>", RegexOptions.None)
                                ElseIf Regex.Match(vData.Thread(xBlockKey).DataValue("Tag"), "<%(?:.|\n)*%>").Success = True Then
                                    mForm.lblInnerScript.Text = "ASP"
                                    strInnerScript = CommonLibClass.GetStringWithRegEx(
                                            vData.Thread(xBlockKey).DataValue("Tag"), "<%((?:.|\n)*)%>", RegexOptions.None)
                                End If
                                DispTreeSub1(vTreeNodes, vIndex, "InnerScript", xWkNode, strInnerScript, xHtmlTagNodeIndex, xHtmlTagNode)
                                xTagName = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(xWkNode), DataClass.eKeyType.Name).
                                        CreateThread("InnerScriptType").CreateThread("txtInnerScript")
                                xTagName.AddData("TextBox", "Type")
                                xTagName.AddData(strInnerScript, "Text")
                                xTagName = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(xWkNode), DataClass.eKeyType.Name).
                                        CreateThread("InnerScriptType").CreateThread("lblInnerScript")
                                xTagName.AddData("TextBox", "Type")
                                xTagName.AddData(mForm.lblInnerScript.Text, "Text")
                                xWkNode.ForeColor = GetColorInSettingType("ツリーのASP,PHPノード")
                                xWkNode = Nothing
                            End With
                        ElseIf vData.Thread(xBlockKey).DataValue("TagName") = "#Script" Then
                            With mTreeCtrl
                                ' Like text blocks, script and style blocks write onto an existing
                                ' xWkNode when one is held, and create a node only when it is
                                ' Nothing. The caption and stored text are the full raw tag
                                ' without decoding.
                                If xWkNode Is Nothing Then
                                    DispTreeSub1(vTreeNodes, vIndex, "Script", xWkNode, "", xHtmlTagNodeIndex, xHtmlTagNode)
                                End If
                                xTagName = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(xWkNode), DataClass.eKeyType.Name).
                                        CreateThread("ScriptType").CreateThread("txtScript")
                                xTagName.AddData("TextBox", "Type")
                                xTagName.AddData(vData.Thread(xBlockKey).DataValue("Tag"), "Text")
                                xWkNode.Text = mApp.FilterNodeText(vData.Thread(xBlockKey).DataValue("Tag"))
                                xWkNode.ForeColor = GetColorInSettingType("ツリーのスクリプトノード")
                                xWkNode = Nothing
                            End With
                        ElseIf vData.Thread(xBlockKey).DataValue("TagName") = "#Style" Then
                            With mTreeCtrl
                                If xWkNode Is Nothing Then
                                    DispTreeSub1(vTreeNodes, vIndex, "Style", xWkNode, "", xHtmlTagNodeIndex, xHtmlTagNode)
                                End If
                                xTagName = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(xWkNode), DataClass.eKeyType.Name).
                                        CreateThread("StyleType").CreateThread("txtStyle")
                                xTagName.AddData("TextBox", "Type")
                                xTagName.AddData(vData.Thread(xBlockKey).DataValue("Tag"), "Text")
                                xWkNode.Text = mApp.FilterNodeText(vData.Thread(xBlockKey).DataValue("Tag"))
                                xWkNode.ForeColor = GetColorInSettingType("ツリーのスタイルノード")
                                xWkNode = Nothing
                            End With
                        Else
                            ' Ordinary element. A Virtual flag on the block selects the VirtualTag
                            ' node name and VirtualTagType settings, and otherwise the HtmlTag and
                            ' TagType pair is used. The node caption starts as the bare tag name
                            ' until the AttributeName block rewrites it.
                            Dim strName As String = ""
                            Dim strAttributeName As String
                            Dim strNodeName1 As String
                            If vData.Thread(xBlockKey).Exists("Virtual") Then
                                strAttributeName = "VirtualTagType"
                                strNodeName1 = "VirtualTag"
                            Else
                                strAttributeName = "TagType"
                                strNodeName1 = "HtmlTag"
                            End If
                            With mTreeCtrl
                                If vData.Thread(xBlockKey).DataValue("TagName") = "#Text" Then
                                    strName = vData.Thread(xBlockKey).DataValue("Tag")
                                Else
                                    strName = vData.Thread(xBlockKey).DataValue("TagName")
                                End If
                                DispTreeSub1(vTreeNodes, vIndex, strNodeName1, xWkNode, strName, xHtmlTagNodeIndex, xHtmlTagNode)
                                ' Must be set before the recursive call below, because that call's
                                ' AttributeName case writes the attributes and the caption onto
                                ' mTagNode.
                                mTagNode = xWkNode

                                xTagName = mSetting.CreateThreadOfPath(
                                mTreeCtrl.GetFullPathOfKey(xWkNode), DataClass.eKeyType.Name).CreateThread(
                                        strAttributeName).CreateThread("txtTag")
                                xTagName.AddData("TextBox", "Type")
                                xTagName.AddData(vData.Thread(xBlockKey).DataValue("TagName"), "Text")
                                xTagName = mSetting.CreateThreadOfPath(
                                mTreeCtrl.GetFullPathOfKey(xWkNode), DataClass.eKeyType.Name).CreateThread(
                                        strAttributeName).CreateThread("chkEmptyElement")
                                xTagName.AddData("CheckBox", "Type")
                                ' Checked is "True" only when Empty exists and equals "True". A
                                ' missing or any other value stores "False".
                                If vData.Thread(xBlockKey).Exists("Empty") Then
                                    If vData.Thread(xBlockKey).DataValue("Empty") = "True" Then
                                        xTagName.AddData("True", "Checked")
                                    Else
                                        xTagName.AddData("False", "Checked")
                                    End If
                                Else
                                    xTagName.AddData("False", "Checked")
                                End If

                                ' The element's children, including its AttributeName block, are
                                ' built under the element node. Only the first nested call at this
                                ' level receives the insert position.
                                If xHtmlTagNode Is Nothing Then
                                    'このパスの時は、＋－なので、xHtmlTagNode=nullの時、新規作成を行う。
                                    xWkNode = DispTree(vFileName, vData.Thread(xBlockKey), xWkNode.Nodes, xWkNode, False, xHtmlTagNodeIndex)
                                    xHtmlTagNode = xWkNode
                                Else
                                    xWkNode = DispTree(vFileName, vData.Thread(xBlockKey), xWkNode.Nodes, xWkNode, False)
                                End If
                                ' The recursion's result is discarded, so the next sibling starts
                                ' without a held node.
                                xWkNode = Nothing

                            End With
                        End If
                End Select
            End If
        Next
        ' Nothing when this level produced no node, for example when it held only attribute or
        ' closing-tag blocks.
        Return xHtmlTagNode
    End Function

    ''' <summary>
    ''' Creates one node and returns it through WkNode. It records whether the node is the first of
    ''' this level or another node at that level. In insert mode, it also inserts a settings thread
    ''' at the matching position under the parent's path, so tree order and data order stay aligned.
    ''' </summary>
    Private Sub DispTreeSub1(ByRef vTreeNodes As TreeNodeCollection, ByVal vIndex As Integer, ByVal vName As String,
            ByRef WkNode As TreeNode, ByVal WkText As String, ByRef WkIndex As Integer, ByRef FirstCreateNode As TreeNode)
        With mTreeCtrl
            ' vIndex is the caller's own index parameter. -1 appends, while any other value
            ' inserts at WkIndex, the caller's running position.
            If vIndex = -1 Then
                WkNode = .AddNode(vTreeNodes, vName, mApp.FilterNodeText(WkText), vName)
            Else
                WkNode = .InsertNode(WkIndex, vTreeNodes, vName, mApp.FilterNodeText(WkText), vName)
                ' WkIndex is ByRef, so a run of inserts at 5 places nodes at 5, 6, 7 and so on, in
                ' document order.
                WkIndex = WkIndex + 1
            End If

            ' FirstCreateNode is the caller's xHtmlTagNode. Filling it here is what gives DispTree
            ' its return value.
            If FirstCreateNode Is Nothing Then
                FirstCreateNode = WkNode
            ElseIf FirstCreateNode.Level = WkNode.Level Then
                'レベルの比較。
                'FirstCreateNodeのレベルと追加ノードのレベルが一致する時、リストに追加ノードを保存する。
                mListOfNodeAddedByDispTree.Add(WkNode)
            End If
            ' Append mode needs no data insertion here. Only insert mode repositions the settings
            ' thread.
            If vIndex = -1 Then
            Else
                Dim xIndex As Integer
                ' After the increment, WkIndex points just past the new node. Example: with three
                ' nodes, an insert at 1 gives Count 4 and WkIndex 2, so the thread goes at the
                ' data number of the node now at 2, just before it. An insert at 3 gives Count 4
                ' and WkIndex 4, so the data number of node 2, the previous last node, plus one is
                ' used.
                If vTreeNodes.Count <= WkIndex Then
                    'カウントアップ中（ノード枝が追加前）
                    xIndex = mSetting.DataNoOfPath(mTreeCtrl.GetFullPathOfKey(vTreeNodes(vTreeNodes.Count - 2)))
                    xIndex = xIndex + 1
                Else
                    'カウントアップ後（ノード枝が追加後）
                    xIndex = mSetting.DataNoOfPath(mTreeCtrl.GetFullPathOfKey(vTreeNodes(WkIndex)))
                End If
                ' The thread is created under the parent node's settings path and named after the
                ' new node's Name, which is the key GetFullPathOfKey uses.
                mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(WkNode.Parent)).
                        InsertThread(xIndex, WkNode.Name)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Parameterless overload that builds nothing and always returns Nothing.
    ''' </summary>
    Overrides Function DispTree() As TreeNode
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds mDispAttribute from the attribute list of the setting type named in the toolbar. If
    ''' no such setting type exists, the table is left empty, so element captions gain no
    ''' attributes.
    ''' </summary>
    Overrides Sub SetDispAttributeList()
        Dim stlSetType As String
        Dim xName As DataClass

        stlSetType = mApp.ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        '属性表示順位の設定
        mDispAttribute.Clear()
        If stlSetType.Length > 0 Then
            xName = gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(stlSetType).Thread(
                        "TreeSetting").Thread("TreeSettingType").Thread("livTreeAttributeList").Thread("ListViewItem")
            ' Each list item key becomes an upper-cased rule key, and its AttributeCondition
            ' becomes the rule's regular expression. A duplicate upper-cased key makes
            ' Hashtable.Add throw.
            For Each xKey As String In xName.Key
                'xKey.ToUpperとするのは、対比する時、xTagName.ToUpperと対比するため。
                'xTagNameは+-のタグ名でToUpper処理されるので、それに対応するため。
                mDispAttribute.Add(xKey.ToUpper, xName.Thread(xKey).Thread("SubItem").DataValue("AttributeCondition"))
            Next
            xName = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds an element caption from a stored List thread: the tag name from the sibling txtTag
    ''' entry, then every admitted attribute in row order, joined by spaces. Example: with the rule
    ''' ID → ^DIV$ and rows id="a" and class="b" on tag div, only id="a" follows the tag name.
    ''' </summary>
    Private Function GetAttributeFromDataClass(vData As DataClass) As String
        Dim xRet As DataClass = New DataClass
        Dim xTagName As String

        With vData
            ' List → grdMarkupProperty → TagType or VirtualTagType, whose txtTag thread holds the
            ' tag name. vData must therefore be a List thread stored in that layout.
            xTagName = .Parent.Parent.Thread("txtTag").DataValue("Text")
            For Each xKey As String In .Key
                Dim xValue As DataClass = .Thread(xKey)
                ' The "*" rule applies to every attribute, and the name-specific rule is checked
                ' separately afterwards. An attribute admitted by both is added twice.
                If mDispAttribute.ContainsKey("*") = True Then
                    GetAttributeSub(xTagName.ToUpper(), mDispAttribute("*"), xValue.DataValue("0"), xValue.DataValue("1"),
                            xValue.DataValue("2"), xRet)
                End If
                If mDispAttribute.ContainsKey(xValue.DataValue("0").ToUpper()) = True Then
                    GetAttributeSub(xTagName.ToUpper(), mDispAttribute(xValue.DataValue("0").ToUpper()), xValue.DataValue("0"), xValue.DataValue("1"),
                            xValue.DataValue("2"), xRet)
                End If
                xValue = Nothing
            Next
        End With
        Return xTagName & " " & xRet.GetAllDataValue(" ")
    End Function


    ''' <summary>
    ''' Same composition as GetAttributeFromDataClass, but it reads the live attribute grid on the
    ''' form and returns the attributes only. The caller prepends the tag text.
    ''' </summary>
    Private Function GetAttributeFromDataGrid() As String
        Dim xRet As DataClass = New DataClass
        For Each row As DataGridViewRow In mForm.grdMarkupProperty.Rows
            ' Rows whose name cell is empty or Nothing are skipped, for example a blank entry row.
            If row.Cells(0).Value <> "" And row.Cells(0).Value IsNot Nothing Then
                Dim EmptyElement As String
                ' An unset checkbox cell counts as False. Only a set, true cell makes the
                ' attribute print as empty quotes.
                If row.Cells(2).Value Is Nothing OrElse row.Cells(2).Value = False Then
                    EmptyElement = "False"
                Else
                    EmptyElement = "True"
                End If
                Dim Value As String
                If row.Cells(1).Value Is Nothing Then
                    Value = ""
                Else
                    Value = row.Cells(1).Value
                End If
                If mDispAttribute.ContainsKey("*") = True Then
                    GetAttributeSub(mForm.txtTag.Text.ToUpper(), mDispAttribute("*"), row.Cells(0).Value, Value,
                            EmptyElement, xRet)
                End If
                If mDispAttribute.ContainsKey(CType(row.Cells(0).Value, String).ToUpper()) = True Then
                    GetAttributeSub(mForm.txtTag.Text.ToUpper(), mDispAttribute(CType(row.Cells(0).Value, String).ToUpper()), row.Cells(0).Value,
                            Value, EmptyElement, xRet)
                End If
            End If
        Next
        Return xRet.GetAllDataValue(" ")
    End Function

    ''' <summary>
    ''' Appends one attribute to vRet when vRegexp matches the tag name, ignoring case. vRet is
    ''' shared by the caller across all rows, so row order sets output order.
    ''' </summary>
    Private Sub GetAttributeSub(ByVal vTagName As String, ByVal vRegexp As String, ByVal vAttribute As String,
            ByVal vValue As String, ByVal vEmptyElement As String, ByVal vRet As DataClass)
        If Regex.Match(vTagName.ToUpper(), vRegexp, RegexOptions.IgnoreCase).Success = True Then
            ' A flag of "False" or an empty flag prints name="value". Any other flag prints
            ' name="", dropping the value. For example, checked with flag "True" gives checked="".
            If vEmptyElement = "False" Or vEmptyElement = "" Then
                vRet.AddData(vAttribute & "=""" & vValue & """", "")
            Else
                vRet.AddData(vAttribute & "=""""", "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes one node's caption and color after its panel was edited. The node kind is chosen
    ''' from the trailing segment of its path, and the text comes from the matching form control.
    ''' </summary>
    Overrides Sub UpdateTreeNodeText(ByVal vPanelFullPathKey As String)
        Dim strTmp As String = ""
        Dim wkPanelFullPathKey As String
        ' The Top node's caption is the file name and is not taken from any panel control.
        If vPanelFullPathKey = "\Top" Then
            Exit Sub
        End If
        ' Raised for the whole update and cleared in Finally, even when an exception propagates,
        ' so the form can tell that these changes come from here.
        mForm.UpdateGrid = True
        Try
            ' A trailing backslash is removed, so "\Top\HtmlTag3\" and "\Top\HtmlTag3" end up at
            ' the same node, and the end-anchored patterns below can match.
            wkPanelFullPathKey = Regex.Replace(vPanelFullPathKey, "\\$", "")
            With mTreeCtrl
                If .GetNodeFromPath(wkPanelFullPathKey) IsNot Nothing Then
                    ' Element paths use the grid and tag text box to rebuild the caption, exactly
                    ' as DispTree does from stored data. The two element patterns are not anchored
                    ' to a backslash, unlike the other kinds.
                    If Regex.Match(wkPanelFullPathKey, "HtmlTag\d*$").Success = True Or
                                Regex.Match(wkPanelFullPathKey, "VirtualTag\d*$").Success = True Then
                        Dim stlAttribute As DataClass = New DataClass
                        'grdMarkupPropertyの場合
                        stlAttribute.AddData(mForm.txtTag.Text, "")
                        stlAttribute.AddData(GetAttributeFromDataGrid(), "")
                        strTmp = mApp.FilterNodeText(stlAttribute.GetAllDataValue(" "))
                        '要素と仮想要素が重複して設定されない事が前提。
                        If Regex.Match(wkPanelFullPathKey, "HtmlTag\d*$").Success = True Then
                            .GetNodeFromPath(wkPanelFullPathKey).ForeColor = GetColorInSettingType("ツリーの要素ノード")
                        Else
                            .GetNodeFromPath(wkPanelFullPathKey).ForeColor = GetColorInSettingType("ツリーの仮想要素ノード")
                        End If
                    ElseIf Regex.Match(wkPanelFullPathKey, "\\Comment\d*$").Success = True Then
                        strTmp = mApp.FilterNodeText(mForm.txtComment.Text)
                        .GetNodeFromPath(wkPanelFullPathKey).ForeColor = Color.Green
                        .GetNodeFromPath(wkPanelFullPathKey).ForeColor = GetColorInSettingType("ツリーのコメントノード")
                    ElseIf Regex.Match(wkPanelFullPathKey, "\\InnerScript\d*$").Success = True Then
                        strTmp = mApp.FilterNodeText(mForm.txtInnerScript.Text)
                        .GetNodeFromPath(wkPanelFullPathKey).ForeColor = GetColorInSettingType("ツリーのASP,PHPノード")
                    ElseIf Regex.Match(wkPanelFullPathKey, "\\HtmlText\d*$").Success = True Then
                        strTmp = mApp.FilterNodeText(mForm.txtText.Text)
                        .GetNodeFromPath(wkPanelFullPathKey).ForeColor = GetColorInSettingType("ツリーのテキストノード")
                    ElseIf Regex.Match(wkPanelFullPathKey, "\\Script\d*$").Success = True Then
                        strTmp = mApp.FilterNodeText(mForm.txtScript.Text)
                        .GetNodeFromPath(wkPanelFullPathKey).ForeColor = GetColorInSettingType("ツリーのスクリプトノード")
                    ElseIf Regex.Match(wkPanelFullPathKey, "\\Style\d*$").Success = True Then
                        strTmp = mApp.FilterNodeText(mForm.txtStyle.Text)
                        .GetNodeFromPath(wkPanelFullPathKey).ForeColor = GetColorInSettingType("ツリーのスタイルノード")
                    ElseIf Regex.Match(wkPanelFullPathKey, "\\Exclamation\d*$").Success = True Then
                        strTmp = mApp.FilterNodeText(mForm.txtExclamation.Text)
                        .GetNodeFromPath(wkPanelFullPathKey).ForeColor = GetColorInSettingType("ツリーの!宣言ノード")
                    ElseIf Regex.Match(wkPanelFullPathKey, "\\Question\d*$").Success = True Then
                        strTmp = mApp.FilterNodeText(mForm.txtQuestion.Text)
                        .GetNodeFromPath(wkPanelFullPathKey).ForeColor = GetColorInSettingType("ツリーの?宣言ノード")
                    ElseIf Regex.Match(wkPanelFullPathKey, "\\ConditionalSection\d*$").Success = True Then
                        strTmp = mApp.FilterNodeText(mForm.txtConditionalSection.Text)
                        .GetNodeFromPath(wkPanelFullPathKey).ForeColor = GetColorInSettingType("ツリーの条件セクションノード")
                    End If
                    ' The text is assigned only when it differs, which avoids a needless node
                    ' repaint.
                    If .GetNodeFromPath(wkPanelFullPathKey).Text <> strTmp Then
                        .GetNodeFromPath(wkPanelFullPathKey).Text = strTmp
                    Else
                    End If
                End If
            End With
        Catch ex As Exception
            Throw ex
        Finally
            mForm.UpdateGrid = False
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the captions and colors of a node and all its descendants from stored data, for
    ''' example after the display settings change. Drawing is suspended for the whole walk and
    ''' resumed in Finally.
    ''' </summary>
    Overrides Sub UpdateAllTreeNodeText(ByVal vPanelFullPathKey As String)
        Dim wkPanelFullPathKey As String
        Try
            mForm.TreeView1.BeginUpdate()
            mForm.UpdateGrid = True
            wkPanelFullPathKey = vPanelFullPathKey
            ' A trailing backslash is added for the settings lookup only. The unmodified path is
            ' still used to find the tree node.
            If Right(wkPanelFullPathKey, 1) <> "\" Then
                wkPanelFullPathKey = wkPanelFullPathKey & "\"
            End If
            ' An unknown path ends the update early, and Finally still resumes drawing and clears
            ' UpdateGrid.
            If mSetting.ExistsOfPath(wkPanelFullPathKey) = False Then
                'パスが存在しない。
                Exit Sub
            Else
            End If
            ' The display length is refreshed before the walk, so every caption is filtered with
            ' the same value.
            mApp.SetTreeDispLength()
            UpdateAllTreeNodeText_Sub(mTreeCtrl.GetNode(vPanelFullPathKey))
        Catch ex As Exception
            Throw ex
        Finally
            mForm.UpdateGrid = False
            mForm.TreeView1.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Recursive worker. The node kind is taken from the settings thread's name, the caption is
    ''' rebuilt from the stored panel data, and then the same is done for each child.
    ''' </summary>
    Private Sub UpdateAllTreeNodeText_Sub(ByVal vNode As TreeNode)
        Dim xWkNode As DataClass
        Dim xName As String
        Dim strTmp As String = ""
        Dim wkNode As TreeNode
        wkNode = vNode
        ' A Nothing argument starts the walk at the Top node.
        If vNode Is Nothing Then
            wkNode = mTreeCtrl.GetNodeFromPath("\Top")
        End If
        xWkNode = mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(wkNode))
        xName = xWkNode.Name
        ' The patterns are unanchored and tested in order, so the order matters. InnerScript is
        ' tested before Script, because "Script\d*" also matches inside "InnerScript".
        If Regex.Match(xName, "HtmlTag\d*").Success = True Or
                    Regex.Match(xName, "VirtualTag\d*").Success = True Then
            Dim xAttributeName = ""
            ' Whichever attribute container the node stored decides both its color and where its
            ' List rows are read from. A node with neither gets an empty caption.
            If xWkNode.Exists("TagType") Then
                xAttributeName = "TagType"
                vNode.ForeColor = GetColorInSettingType("ツリーの要素ノード")
            ElseIf xWkNode.Exists("VirtualTagType") Then
                xAttributeName = "VirtualTagType"
                vNode.ForeColor = GetColorInSettingType("ツリーの仮想要素ノード")
            End If
            If xAttributeName <> "" Then
                strTmp = mApp.FilterNodeText(GetAttributeFromDataClass(
                            xWkNode.Thread(xAttributeName).Thread("grdMarkupProperty").Thread("List")))
            End If
        ElseIf (Regex.Match(xName, "Top").Success = True) Then
            ' The Top caption is the open file's name, or a fixed label when no file is open.
            If mApp.OpenFilePath <> "" Then
                strTmp = Path.GetFileName(mApp.OpenFilePath)
            Else
                strTmp = "トップノード"
            End If
        ElseIf Regex.Match(xName, "Comment\d*").Success = True Then
            strTmp = mApp.FilterNodeText(xWkNode.Thread("CommentType").Thread("txtComment").DataValue("Text"))
            vNode.ForeColor = GetColorInSettingType("ツリーのコメントノード")
        ElseIf Regex.Match(xName, "InnerScript\d*").Success = True Then
            strTmp = mApp.FilterNodeText(xWkNode.Thread("InnerScriptType").Thread("txtInnerScript").DataValue("Text"))
            vNode.ForeColor = GetColorInSettingType("ツリーのASP,PHPノード")
        ElseIf Regex.Match(xName, "HtmlText\d*").Success = True Then
            strTmp = mApp.FilterNodeText(xWkNode.Thread("TextType").Thread("txtText").DataValue("Text"))
            vNode.ForeColor = GetColorInSettingType("ツリーのテキストノード")
        ElseIf Regex.Match(xName, "Script\d*").Success = True Then
            strTmp = mApp.FilterNodeText(xWkNode.Thread("ScriptType").Thread("txtScript").DataValue("Text"))
            vNode.ForeColor = GetColorInSettingType("ツリーのスクリプトノード")
        ElseIf Regex.Match(xName, "Style\d*").Success = True Then
            strTmp = mApp.FilterNodeText(xWkNode.Thread("StyleType").Thread("txtStyle").DataValue("Text"))
            vNode.ForeColor = GetColorInSettingType("ツリーのスタイルノード")
        ElseIf Regex.Match(xName, "Exclamation\d*").Success = True Then
            strTmp = mApp.FilterNodeText(xWkNode.Thread("ExclamationType").Thread("txtExclamation").DataValue("Text"))
            vNode.ForeColor = GetColorInSettingType("ツリーの!宣言ノード")
        ElseIf Regex.Match(xName, "Question\d*").Success = True Then
            strTmp = mApp.FilterNodeText(xWkNode.Thread("QuestionType").Thread("txtQuestion").DataValue("Text"))
            vNode.ForeColor = GetColorInSettingType("ツリーの?宣言ノード")
        ElseIf Regex.Match(xName, "ConditionalSection\d*").Success = True Then
            strTmp = mApp.FilterNodeText(xWkNode.Thread("ConditionalSectionType").Thread("txtConditionalSection").DataValue("Text"))
            vNode.ForeColor = GetColorInSettingType("ツリーの条件セクションノード")
        End If
        ' Every visited node gets a caption, and a node whose name matches no case gets an empty
        ' one.
        wkNode.Text = strTmp
        xWkNode = Nothing
        For Each xNode As TreeNode In wkNode.Nodes
            UpdateAllTreeNodeText_Sub(xNode)
        Next
    End Sub

    ''' <summary>
    ''' Reads the named color from the active setting type's color list. If the setting type is
    ''' missing, an entry is absent, or the stored value cannot be parsed, the exception is
    ''' swallowed and an empty Color is returned.
    ''' </summary>
    Overrides Function GetColorInSettingType(ByVal vName As String) As Color
        Dim stlSetType As String
        Dim xName As DataClass
        Dim xColor As String

        stlSetType = mApp.ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        '表示色の設定
        GetColorInSettingType = New Color
        Try
            If stlSetType.Length > 0 Then
                xName = gConfig.ThreadOfPath("\Home\Markup\SettingTypeList\").Thread(stlSetType).Thread(
                            "SettingTypeType").Thread("livColorList").Thread("ListViewItem").
                            Thread(vName).Thread("SubItem")
                ' The stored value is six hex digits for RGB, and "FF" adds full opacity. Example:
                ' "FF0000" becomes "FFFF0000", which Convert.ToInt32 reads as -65536, and FromArgb
                ' turns into opaque red.
                xColor = "FF" & xName.DataValue("TargetColor")
                GetColorInSettingType = Color.FromArgb(Convert.ToInt32(xColor, 16))
                xName = Nothing
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Applies collapse rules stored on virtual tags to a node and then to all its descendants. The
    ''' value "this" collapses only the node, and "all" collapses it together with its subtree.
    ''' </summary>
    Overrides Sub CollapseNodeSpecified(ByVal aNode As TreeNode)
        Dim xWkNode As DataClass

        xWkNode = mApp.Setting.ThreadOfPath(mApp.TreeCtrl.GetFullPathOfKey(aNode))
        ' Only virtual tags are checked. Ordinary elements apply their collapse attribute once in
        ' DispTree, with the values true and false instead.
        If xWkNode.Exists("VirtualTagType") Then
            Dim xTagName = xWkNode.Thread("VirtualTagType").Thread("grdMarkupProperty").Thread("List")
            For Each xKey As String In xTagName.Key
                Dim xAttributeAndValue = xTagName.Thread(xKey)
                ' Name and value are compared without regard to case. Any other value of a
                ' collapse attribute leaves the node unchanged.
                If xAttributeAndValue.DataValue("0").ToLower = "collapse" Then
                    If xAttributeAndValue.DataValue("1").ToLower = "this" Then
                        aNode.Collapse(True)
                    ElseIf xAttributeAndValue.DataValue("1").ToLower = "all" Then
                        aNode.Collapse(False)
                    End If
                End If
                xAttributeAndValue = Nothing
            Next
            xTagName = Nothing
        End If
        xWkNode = Nothing
        ' Children are visited after the parent, so a rule on a descendant is applied after any
        ' collapse of its ancestor.
        For Each xNode As TreeNode In aNode.Nodes
            CollapseNodeSpecified(xNode)
        Next
    End Sub
End Class
