' Builds and refreshes the tree view for a parsed CSS sheet, and mirrors each node into the
' settings store mSetting under the node's key path, with an "i1" index keyed by display text. A
' load first calls DispTreeBeforeProc, which records the parse data, the target collection and the
' add or insert mode. It then calls DispTree, which walks the parse data recursively, hands each
' "#Top", "#AtRule", "#Selector", "#Comment" and "#Exclusion" entry to its handler, and returns
' the first node added. The handlers share the anchor and current-node fields: level-one nodes are
' placed relative to the anchor, and deeper selector levels go under the node handled just before.
' Existing selector nodes are found through the "i1" index, so rules with a shared prefix share
' nodes; ReIndex rebuilds that index, and the UpdateTreeNodeText methods refresh node texts and
' colors from the form or from the settings.
Imports MarkupTreeLib.BelvoRo.VB
Imports System.IO
Imports System.Text.RegularExpressions

Public Class AppCssDispTreeClass : Inherits AppBaseDispTreeClass

    ''' <summary>
    ''' Application object that supplies FilterNodeText for node texts, the open file path,
    ''' SetTreeDispLength and the lookup of the active setting type used for colors.
    ''' </summary>
    Private mApp As AppCssApplicationClass

    ''' <summary>
    ''' Anchor for level-one placement: eAdd appends under it, and insert mode puts new nodes at its
    ''' index among its siblings. TopNodeProc replaces it with the new file-name root.
    ''' </summary>
    Private mInitialCurrentTreeNode As TreeNode             'ツリーに追加するときに、事前の情報を取得する
    Private mInitialCurrentTreeNodes As TreeNodeCollection  '（ツリービューへの追加時）
    ''' <summary>
    ''' Node created or found last; each deeper selector level is searched or added under it, so it
    ''' must hold the previous level's node when the next level is handled.
    ''' </summary>
    Private mCurrentTreeNode As TreeNode                    'ツリーに追加するときに、基準となるノードを保持（ツリービューへの追加時）
    ''' <summary>
    ''' Set by DispTreeBeforeProc and read only by TopNodeProc, which adds the file-name root into
    ''' it.
    ''' </summary>
    Private mCurrentTreeNodes As TreeNodeCollection         'ツリービューへの追加先
    Private mParseData As DataClass                         'ツリーに表示するデータ
    Private mFileName As String = ""                        'ファイル名
    Private mCurrentSetting As DataClass                    '設定データの修正
    Private mTreeView As TreeView                           'ツリービュー（削除用）
    Private mAddMode As AppDispTreeInterface.AddMode        '追加時のモードを保持
    ''' <summary>
    ''' Reset by DispTreeBeforeProc and filled once by SetFirstAddNode; DispTree returns it, and it
    ''' stays Nothing when a load adds no node.
    ''' </summary>
    Private mFirstAddNode As TreeNode = Nothing             '追加したノード
#Region "追加ルーチン"
    'コンストラクタ
    Public Sub New(ByVal vForm As System.Windows.Forms.Form, _
                    ByVal vApplication As AppCssApplicationClass, _
                    ByVal vTreeCtrl As TreeAndPanelContorlClass, _
                    ByVal vMsg As MessageControlClass, _
                    ByVal vSetting As DataClass)

        ' CType throws InvalidCastException unless vForm is a FormMarkupMain; later code reads
        ' that form's text boxes, TreeView1, UpdateGrid flag and tool strip.
        mForm = CType(vForm, FormMarkupMain)
        mApp = vApplication
        mTreeCtrl = vTreeCtrl
        mMsg = vMsg
        mSetting = vSetting
    End Sub
    Public Overrides Sub DispTreeBeforeProc(ByVal vParseData As DataClass, _
                                            ByVal vCurrentTreeNode As TreeNode, _
                                            ByVal vTreeView As TreeView, _
                                            ByVal vAddMode As AppDispTreeInterface.AddMode, _
                                            Optional ByVal vFileName As String = "")
        mApp.SetTreeDispLength()

        mParseData = vParseData
        mTreeView = vTreeView
        mAddMode = vAddMode
        mFileName = vFileName
        ' Cleared together with the four placement fields below, so a load never reports or places
        ' against nodes left over from an earlier load.
        mFirstAddNode = Nothing

        '初期化
        mInitialCurrentTreeNode = Nothing
        mInitialCurrentTreeNodes = Nothing
        mCurrentTreeNode = Nothing
        mCurrentTreeNodes = Nothing

        '追加先の指定

        If vCurrentTreeNode Is Nothing Then
            ' With no node given, new nodes go into the tree's root collection and both node
            ' fields stay Nothing. Handlers that read mInitialCurrentTreeNode then depend on
            ' TopNodeProc setting it from a file name.
            mCurrentTreeNodes = vTreeView.Nodes
            mInitialCurrentTreeNodes = vTreeView.Nodes

            mCurrentTreeNode = vCurrentTreeNode
            mInitialCurrentTreeNode = vCurrentTreeNode
            Exit Sub
        End If
        mCurrentTreeNode = vCurrentTreeNode
        mInitialCurrentTreeNode = vCurrentTreeNode

        ' eAdd targets the node's own children; eInsert targets the collection that holds the
        ' node, which is the root when it has no parent. With any other mode both collections stay
        ' Nothing.
        If vAddMode = AppDispTreeInterface.AddMode.eAdd Then
            mCurrentTreeNodes = vCurrentTreeNode.Nodes
            mInitialCurrentTreeNodes = vCurrentTreeNode.Nodes
        ElseIf vAddMode = AppDispTreeInterface.AddMode.eInsert Then
            If vCurrentTreeNode.Parent Is Nothing Then
                mCurrentTreeNodes = vTreeView.Nodes
                mInitialCurrentTreeNodes = vTreeView.Nodes
            Else
                mCurrentTreeNodes = vCurrentTreeNode.Parent.Nodes
                mInitialCurrentTreeNodes = vCurrentTreeNode.Parent.Nodes
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the "i1" index that ExistNodePosition and GetNodePosition search. With no node, the
    ''' index is dropped and recreated from the "Top" thread. With a node, RemoveIndex runs on that
    ''' node's settings thread only, and ReIndexSub then adds the entries back.
    ''' </summary>
    Public Overrides Sub ReIndex(Optional ByVal vNode As TreeNode = Nothing)
        Dim aData As DataClass

        '設定データのインデックスを再作成
        If vNode Is Nothing Then
            mSetting.RemoveIndex("i1")
            mSetting.AddIndex("i1", "Top")
            aData = mSetting.CreateThread("Top")
        Else
            aData = mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(vNode))
            aData.RemoveIndex("i1")
        End If

        ReIndexSub(aData, vNode)
    End Sub
    ''' <summary>
    ''' Entry texts must match the node texts that FullPath joins: a selector thread uses its
    ''' txtSelector text, and the top thread uses "トップノード" or the node's text. Recursion enters only
    ''' child threads that have "SelectorType", so at-rule, comment and exclusion threads and
    ''' everything under them get no entry. The TopType branch only affects the starting thread.
    ''' </summary>
    Private Sub ReIndexSub(ByVal vData As DataClass, _
                            ByVal vNode As TreeNode)
        Dim aKey As String

        With vData
            If .Exists("SelectorType") Then
                .AddIndex("i1", .Thread("SelectorType").Thread("txtSelector").DataValue("Text"))
            ElseIf .Exists("TopType") Then
                If vNode Is Nothing Then
                    .AddIndex("i1", "トップノード")
                Else
                    .AddIndex("i1", vNode.Text)
                End If
            End If
            For Each aKey In .Key
                If .DataType(aKey) = DataClass.eDataType.Thread Then
                    If .Thread(aKey).Exists("SelectorType") Then
                        ReIndexSub(.Thread(aKey), vNode)
                    End If
                End If
            Next aKey
        End With

    End Sub
    Public Overrides Function DispTree() As TreeNode
        Dim aFirstAddNode As TreeNode

        Call DsipTreeSub(mParseData)

        aFirstAddNode = mFirstAddNode
        Return aFirstAddNode
    End Function
    ''' <summary>
    ''' Handles vData's own tag first and then recurses into child threads in key order, so a
    ''' parent's node exists before its children are placed. Child threads with no TagName or with
    ''' another tag are not visited; SelectorNodeProc reads a rule's properties itself.
    ''' </summary>
    Private Sub DsipTreeSub(ByVal vData As DataClass)
        Dim aKey As String
        Dim aTagName As String
        Dim aData As DataClass

        With vData
            If .Exists("TagName") Then
                aTagName = .DataValue("TagName")
                Select Case aTagName
                    Case "#Top"         'CSS解析の時は「トップノード」
                        Call TopNodeProc(vData)
                    Case "#AtRule"      '＠ルール
                        Call AtRuleNodeProc(vData)
                    Case "#Selector"    'セレクタ・プロパティグループ
                        Call SelectorNodeProc(vData)
                    Case "#Comment"     'コメント
                        Call CommentNodeProc(vData)
                    Case "#Exclusion"   '除外
                        Call ExclusionNodeProc(vData)
                End Select
            End If

            For Each aKey In .Key
                If .DataType(aKey) = DataClass.eDataType.Thread Then
                    aData = .Thread(aKey)
                    If aData.Exists("TagName") Then
                        ' A child carrying a LineCount moves the progress bar to that line, and
                        ' DoEvents lets the form repaint and handle input while a long sheet
                        ' loads.
                        If aData.Exists("LineCount") Then
                            mMsg.SetCountValue("プログレスバー", CLng(aData.DataValue("LineCount")))
                            Application.DoEvents()
                        End If

                        aTagName = aData.DataValue("TagName")
                        Select Case aTagName
                            Case "#Top", "#AtRule", "#Selector", "#Comment", "#Exclusion"
                                Call DsipTreeSub(vData.Thread(aKey))
                        End Select
                    End If
                    aData = Nothing
                End If
            Next aKey
        End With
    End Sub
    ''' <summary>
    ''' Does nothing without a file name. In that case no root node is made, and later nodes go
    ''' wherever DispTreeBeforeProc pointed.
    ''' </summary>
    Private Sub TopNodeProc(ByVal vData As DataClass)
        If mFileName.Length > 0 Then
            With mTreeCtrl
                'ファイル名をルートノードとして設定
                mCurrentTreeNode = .AddNode(mCurrentTreeNodes, "Top", Path.GetFileName(mFileName), "Top")
                ' The new root becomes the anchor, so the at-rules, level-one selectors, comments
                ' and exclusions of this load all go beneath it.
                mInitialCurrentTreeNode = mCurrentTreeNode
                mInitialCurrentTreeNodes = mCurrentTreeNode.Nodes

                Call SetFirstAddNode(mCurrentTreeNode)
                mForm.Text = mFileName + " - MarkupTree"
                mCurrentTreeNode.ForeColor = GetColorInSettingType("ツリーのトップノード")
            End With

            ' 設定ファイルの処理
            mSetting.AddIndex("i1", "Top")
            ' The root's settings thread gets a TopType marker, which ReIndexSub checks, and an
            ' "i1" entry named by the file name. That is the same text the node shows, so index
            ' paths built from FullPath start with it.
            With mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(mCurrentTreeNode))
                Call .CreateThread("TopType")
                .AddIndex("i1", Path.GetFileName(mFileName))
            End With
        End If
    End Sub
    ''' <summary>
    ''' Placed only relative to the anchor and never under mCurrentTreeNode, so its position does
    ''' not depend on the node handled just before it.
    ''' </summary>
    Private Sub AtRuleNodeProc(ByVal vData As DataClass)
        Dim aAtRule As String
        Dim aIndex As Integer

        '初期ノードでの位置
        With mTreeCtrl
            aAtRule = vData.DataValue("AtRuleString")
            If mAddMode = AppDispTreeInterface.AddMode.eAdd Then
                mCurrentTreeNode = .AddNode(mInitialCurrentTreeNode.Nodes, "AtRule", mApp.FilterNodeText(aAtRule), "AtRule")
            Else
                ' TreeNodeCollection.Insert at the anchor's index pushes the anchor down by one,
                ' so the new node lands just before it. For example, with the anchor at index 2,
                ' the new node takes index 2 and the anchor moves to 3. The settings thread is
                ' inserted at the anchor's position under the parent's thread, so the settings
                ' order keeps matching the tree order.
                mCurrentTreeNode = .InsertNode(mInitialCurrentTreeNode.Index, mInitialCurrentTreeNode.Parent.Nodes, "AtRule", mApp.FilterNodeText(aAtRule), "AtRule")
                aIndex = mSetting.DataNoOfPath(mTreeCtrl.GetFullPathOfKey(mInitialCurrentTreeNode))
                mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(mInitialCurrentTreeNode.Parent)).InsertThread(aIndex, mCurrentTreeNode.Name)
            End If
            mCurrentTreeNode.ForeColor = GetColorInSettingType("ツリーの@ルールノード")

            Call SetFirstAddNode(mCurrentTreeNode)

            ' 設定ファイルの処理
            mCurrentSetting = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(mCurrentTreeNode)). _
                                            CreateThread("AtRuleType").CreateThread("txtAtRule")
            ' Stores the raw at-rule text, while the node shows it passed through FilterNodeText;
            ' UpdateAllTreeNodeText_Sub rebuilds the node text from this stored value.
            mCurrentSetting.AddData("TextBox", "Type")
            mCurrentSetting.AddData(aAtRule, "Text")
            mCurrentSetting = Nothing
        End With
    End Sub
    Private Sub SelectorNodeProc(ByVal vData As DataClass)
        Dim aCurrentSetting As DataClass
        Dim aFirstFlag As Boolean = False
        Dim aData As DataClass = New DataClass
        Dim aBaseData As DataClass = New DataClass
        Dim aIndex As Integer
        Dim aLevel As Integer
        Dim aSearchTreeNode As TreeNode
        Dim aSearchIndex As Integer
        ' Selector
        aIndex = 1   'セレクタのレベル
        aSearchIndex = 1
        ' The first pass merges the rule's comma-separated selectors level by level: aBaseData
        ' remembers which parts a level already has, and aData joins new parts with commas. For
        ' example, "div p, div span" gives the chains {div, p} and {div, span}, so aData level 1
        ' is "div" and level 2 is "p,span". Every part of a chain counts as a level, including
        ' duplicates and ">".
        With vData.Thread("SList")
            For Each aKey As String In .Key
                aIndex = 1
                With .Thread(aKey)
                    For Each aKey2 As String In .Key
                        With .Thread(aKey2)
                            ' Relies on CreateThread returning the existing thread for a level, so
                            ' the Exists check sees the parts stored by earlier chains.
                            If Not aBaseData.CreateThread(CStr(aIndex)).Exists(.DataValue("Selector")) Then
                                aBaseData.CreateThread(CStr(aIndex)).AddData("", .DataValue("Selector"))
                                If aData.CreateThread(CStr(aIndex)).DataValue("Selector") = "" Then
                                    aData.CreateThread(CStr(aIndex)).AddData(.DataValue("Selector"), "Selector")
                                Else
                                    aData.CreateThread(CStr(aIndex)).AddData(aData.CreateThread(CStr(aIndex)).DataValue("Selector") _
                                                                                & "," & .DataValue("Selector"), "Selector")
                                End If
                            End If
                        End With
                        aIndex += 1
                    Next aKey2
                End With
            Next aKey
        End With

        ' The second pass makes one tree level per aData entry. aSearchIndex counts every entry,
        ' but aIndex counts only the entries that become nodes. A ">" entry makes no node and only
        ' marks the next node as a child selector. For example, "ul > li" gives the entries ul, >
        ' and li; li is tree level 2 but entry 3.
        With aData
            aIndex = 1
            aSearchIndex = 1
            For Each aKey As String In .Key
                With .Thread(aKey)

                    If .DataValue("Selector") = ">" Then
                        aFirstFlag = True
                    Else
                        ' Level one is searched from the anchor and deeper levels from the node
                        ' just made or found, which chains the levels into one path.
                        If aIndex = 1 Then
                            aSearchTreeNode = mInitialCurrentTreeNode
                        Else
                            aSearchTreeNode = mCurrentTreeNode
                        End If
                        ' An existing node with the same text at this position is reused, so rules
                        ' that share a prefix share nodes; otherwise a new node is created.
                        If ExistNodePosition(aSearchTreeNode, .DataValue("Selector"), aIndex) = False Then
                            If mAddMode = AppDispTreeInterface.AddMode.eAdd Or aIndex > 1 Then
                                mCurrentTreeNode = mTreeCtrl.AddNode(aSearchTreeNode.Nodes, "Selector", .DataValue("Selector"), "Selector")
                            Else
                                ' Only level one in insert mode goes before the anchor among its
                                ' siblings, with a settings thread inserted at the anchor's
                                ' position and indexed; every other level is appended.
                                mCurrentTreeNode = mTreeCtrl.InsertNode(mInitialCurrentTreeNode.Index, aSearchTreeNode.Parent.Nodes, "Selector", .DataValue("Selector"), "Selector")
                                aLevel = mSetting.DataNoOfPath(mTreeCtrl.GetFullPathOfKey(mInitialCurrentTreeNode))
                                mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(mInitialCurrentTreeNode.Parent)).InsertThread(aLevel, mCurrentTreeNode.Name).AddIndex("i1", .DataValue("Selector"))
                            End If

                            Call SetFirstAddNode(mCurrentTreeNode)
                            ' 設定ファイルの処理
                            mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(mCurrentTreeNode)).AddIndex("i1", .DataValue("Selector"))
                        Else
                            mCurrentTreeNode = GetNodePosition(aSearchTreeNode, .DataValue("Selector"), aIndex)
                        End If
                        mCurrentTreeNode.ForeColor = GetColorInSettingType("ツリーのセレクタノード")
                        'Selectorの詳細設定を読み込む
                        ' 設定ファイルの処理
                        aCurrentSetting = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(mCurrentTreeNode)). _
                                                    CreateThread("SelectorType").CreateThread("grdCssProperty")
                        aCurrentSetting.AddData("DataGridView", "Type")
                        aCurrentSetting.CreateThread("List")
                        ' Only the last entry receives the declarations, so the intermediate nodes
                        ' keep an empty list. Row columns are "0" name, "1" value and "2" whether
                        ' the row came from a comment. aIndex2 is passed by reference, so rows
                        ' read from comments continue the numbering.
                        If aData.Count = aSearchIndex Then
                            With vData.Thread("Property")
                                Dim aIndex2 As Integer = 0
                                aCurrentSetting = aCurrentSetting.Thread("List")
                                aIndex2 = 0
                                For Each aKey2 As String In .Key
                                    If .Thread(aKey2).DataValue("TagName") = "#Property" Then
                                        aCurrentSetting.CreateThread(CStr(aIndex2)).AddData(.Thread(aKey2).DataValue("Name"), "0")
                                        aCurrentSetting.Thread(CStr(aIndex2)).AddData(.Thread(aKey2).DataValue("Value"), "1")
                                        aCurrentSetting.Thread(CStr(aIndex2)).AddData("False", "2")
                                        aIndex2 += 1
                                    ElseIf .Thread(aKey2).DataValue("TagName") = "#Comment" Then
                                        Call SetPropertyComment(aCurrentSetting, aIndex2, .Thread(aKey2).DataValue("Comment"))
                                    End If
                                Next aKey2
                                ' When every level was reused, no node was recorded above, so this
                                ' records the rule's last node as the first added node, provided
                                ' it got at least one row.
                                If aIndex2 > 0 Then
                                    Call SetFirstAddNode(mCurrentTreeNode)
                                End If
                            End With
                        End If

                        aCurrentSetting = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(mCurrentTreeNode)). _
                                                CreateThread("SelectorType").CreateThread("txtSelector")
                        aCurrentSetting.AddData("TextBox", "Type")
                        aCurrentSetting.AddData(.DataValue("Selector"), "Text")

                        ' Checked is "True" only for the node that directly follows a ">" entry.
                        aCurrentSetting = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(mCurrentTreeNode)).Thread("SelectorType").CreateThread("chkChildSelector")
                        aCurrentSetting.AddData("CheckBox", "Type")
                        If aFirstFlag Then
                            aCurrentSetting.AddData("True", "Checked")
                        Else
                            aCurrentSetting.AddData("False", "Checked")
                        End If

                        aIndex += 1
                        ' Cleared after each node, so only the node immediately after ">" is
                        ' marked.
                        aFirstFlag = False
                    End If
                    aSearchIndex += 1

                End With
            Next aKey
        End With
    End Sub
    ''' <summary>
    ''' GetCurrentLevel looks ahead to the selector that follows the comment and creates that
    ''' selector's ancestor nodes now, so the comment lands where the selector's last node will go.
    ''' SelectorNodeProc later finds those ancestors through the index instead of duplicating them.
    ''' For example, before "div p {…}", div is found or made under the anchor, aLevel returns 2,
    ''' and the comment is appended to div's children ahead of p.
    ''' </summary>
    Private Sub CommentNodeProc(ByVal vData As DataClass)
        Dim aLevel As Integer = 1
        Dim aNodes As TreeNodeCollection
        aNodes = GetCurrentLevel(mInitialCurrentTreeNodes, vData.Parent, vData.Name, mInitialCurrentTreeNode, aLevel)

        With mTreeCtrl
            Dim aComment As String = MarkupTreeLib.BelvoRo.VB.CommonLibClass.GetStringWithRegEx(vData.DataValue("Comment"), "/\*((?:.|\n)*)\*/")

            If mAddMode = AppDispTreeInterface.AddMode.eAdd Or aLevel > 1 Then
                mCurrentTreeNode = .AddNode(aNodes, "Comment", mApp.FilterNodeText(aComment), "Comment")
            Else
                ' A level-one comment in insert mode goes before the anchor; here aNodes is
                ' mInitialCurrentTreeNodes, the anchor's own collection, and the settings thread
                ' is inserted to match.
                mCurrentTreeNode = .InsertNode(mInitialCurrentTreeNode.Index, aNodes, "Comment", mApp.FilterNodeText(aComment), "Comment")
                Dim aIndex As Integer = mSetting.DataNoOfPath(mTreeCtrl.GetFullPathOfKey(mInitialCurrentTreeNode))
                mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(mInitialCurrentTreeNode.Parent)).InsertThread(aIndex, mCurrentTreeNode.Name)
            End If
            mCurrentTreeNode.ForeColor = GetColorInSettingType("ツリーのコメントノード")

            Call SetFirstAddNode(mCurrentTreeNode)

            ' 設定ファイルの処理
            mCurrentSetting = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(mCurrentTreeNode)). _
                                            CreateThread("CommentType").CreateThread("txtComment")
            mCurrentSetting.AddData("TextBox", "Type")
            mCurrentSetting.AddData(aComment, "Text")
            mCurrentSetting = Nothing
        End With
    End Sub
    ''' <summary>
    ''' Placed like an at-rule: appended under the anchor, or in insert mode placed just before it
    ''' with a settings thread at the matching position.
    ''' </summary>
    Private Sub ExclusionNodeProc(ByVal vData As DataClass)
        Dim aExclusion As String
        Dim aIndex As Integer

        '初期ノードでの位置
        With mTreeCtrl
            aExclusion = vData.DataValue("ExclusionString")
            If mAddMode = AppDispTreeInterface.AddMode.eAdd Then
                mCurrentTreeNode = .AddNode(mInitialCurrentTreeNode.Nodes, "Exclusion", mApp.FilterNodeText(aExclusion), "Exclusion")
            Else
                mCurrentTreeNode = .InsertNode(mInitialCurrentTreeNode.Index, mInitialCurrentTreeNode.Parent.Nodes, "Exclusion", mApp.FilterNodeText(aExclusion), "Exclusion")
                aIndex = mSetting.DataNoOfPath(mTreeCtrl.GetFullPathOfKey(mInitialCurrentTreeNode))
                mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(mInitialCurrentTreeNode.Parent)).InsertThread(aIndex, mCurrentTreeNode.Name)
            End If
            mCurrentTreeNode.ForeColor = GetColorInSettingType("ツリーの解析除外文字ノード")

            Call SetFirstAddNode(mCurrentTreeNode)

            ' 設定ファイルの処理
            mCurrentSetting = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(mCurrentTreeNode)). _
                                        CreateThread("ExclusionType").CreateThread("txtExclusion")
            ' Stores the raw excluded text; the node shows its filtered form, and
            ' UpdateAllTreeNodeText_Sub rebuilds the node text from this stored value.
            mCurrentSetting.AddData("TextBox", "Type")
            mCurrentSetting.AddData(aExclusion, "Text")
            mCurrentSetting = Nothing
        End With
    End Sub
    ''' <summary>
    ''' Keeps only the first node passed during a load; DispTreeBeforeProc resets it for the next
    ''' load.
    ''' </summary>
    Private Sub SetFirstAddNode(ByVal vNode As TreeNode)
        If mFirstAddNode Is Nothing Then
            mFirstAddNode = vNode
        End If
    End Sub
    ''' <summary>
    ''' Searches the "i1" index by a path of node texts, because TreeNode.FullPath joins Text
    ''' values, so a match needs an index built from the same texts. Level one in insert mode
    ''' searches under the anchor's parent, where the new node will go; every other case searches
    ''' under vNode. For example, with eAdd, an anchor text of "a.css" and the selector "div", the
    ''' path is "\a.css\div". A "&gt;" part is reported as present, so no node is made for it.
    ''' </summary>
    Private Function ExistNodePosition(ByVal vNode As TreeNode, ByVal vSelector As String, Optional vLevel As Integer = 0) As Boolean
        If vNode Is Nothing Then
            Return False
        Else
            If vSelector = ">" Then
                Return True
            Else
                If mAddMode = AppDispTreeInterface.AddMode.eAdd Or vLevel > 1 Then
                    Return mSetting.ExistsOfIndexPath("i1", "\" + vNode.FullPath + "\" + vSelector)
                Else
                    Return mSetting.ExistsOfIndexPath("i1", "\" + vNode.Parent.FullPath + "\" + vSelector)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Uses the same path choice as ExistNodePosition. The index entry's "Ref" thread holds a
    ''' settings thread as its first reference, and that thread's path is turned back into a tree
    ''' node. When no entry exists, it returns the search node, or that node's parent at level one
    ''' in insert mode.
    ''' </summary>
    Private Function GetNodePosition(ByVal vNode As TreeNode, ByVal vSelector As String, Optional vLevel As Integer = 0) As TreeNode
        If vNode Is Nothing Then
            Return vNode
        Else
            If mAddMode = AppDispTreeInterface.AddMode.eAdd Or vLevel > 1 Then
                If mSetting.ExistsOfIndexPath("i1", "\" + vNode.FullPath + "\" + vSelector) Then
                    Return mTreeCtrl.GetNode(CType(mSetting.IndexOfPath("i1", "\" + vNode.FullPath + "\" + vSelector).Thread("Ref").DataReferenceOfNumber(1), DataClass).GetPath)
                Else
                    Return vNode
                End If
            Else
                If mSetting.ExistsOfIndexPath("i1", "\" + vNode.Parent.FullPath + "\" + vSelector) Then
                    Return mTreeCtrl.GetNode(CType(mSetting.IndexOfPath("i1", "\" + vNode.Parent.FullPath + "\" + vSelector).Thread("Ref").DataReferenceOfNumber(1), DataClass).GetPath)
                Else
                    Return vNode.Parent
                End If
            End If
        End If
    End Function
    Private Sub SetPropertyComment(ByVal vSettingThread As DataClass, _
                                    ByRef vIndex As Integer, _
                                    ByVal vComment As String)
        Dim aCommentArray As String() = MarkupTreeLib.BelvoRo.VB.CommonLibClass.GetStringWithRegEx(vComment, "/\*((?:.|\n)*)\*/").Replace(vbCr, "").Replace(vbLf, "").Replace(vbTab, "").Split(";")
        For Each aPropertyComment As String In aCommentArray
            With vSettingThread
                Dim aCommentPartArray As Array = aPropertyComment.Split(":")
                If aCommentPartArray.Length = 2 Then
                    .CreateThread(CStr(vIndex)).AddData(Trim(CStr(aCommentPartArray(0))), "0")
                    .Thread(CStr(vIndex)).AddData(Trim(CStr(aCommentPartArray(1))), "1")
                    .Thread(CStr(vIndex)).AddData("True", "2")
                    vIndex += 1
                End If
            End With

        Next aPropertyComment
    End Sub
    ''' <summary>
    ''' Scans forward from position vNo in vData, over comments, for the first "#Selector" entry and
    ''' uses only its first selector list. For every level except the last it finds or creates the
    ''' node and writes its grid and txtSelector settings. It then returns the child collection of
    ''' the last such node. A one-level selector, or no selector before the next at-rule, excluded
    ''' block or the end, returns vNodes.
    ''' </summary>
    Private Function GetCurrentLevel(ByVal vNodes As TreeNodeCollection, _
                                        ByVal vData As DataClass, _
                                        ByVal vNo As String, _
                                        ByVal vBaseNode As TreeNode, _
                                        ByRef vIndex As Integer) As TreeNodeCollection
        With vData
            For i = CInt(vNo) To .Count
                If .Thread(CStr(i)).DataValue("TagName") = "#Selector" Then
                    With .Thread(CStr(i)).Thread("SList")
                        If .Exists("1") Then
                            With .Thread("1")
                                Dim aData As DataClass = New DataClass
                                Dim aSearchTreeNode As TreeNode
                                Dim aLevel As Integer
                                For Each xKey As String In .Key
                                    ' Levels are built only for chains with more than one part,
                                    ' and only before the last part; the last part is left for
                                    ' SelectorNodeProc to create along with its properties.
                                    If .Count > 1 And vIndex < .Count Then
                                        With .Thread(xKey)

                                            If vIndex = 1 Then
                                                aSearchTreeNode = vBaseNode
                                            Else
                                                aSearchTreeNode = mCurrentTreeNode
                                            End If
                                            If ExistNodePosition(aSearchTreeNode, .DataValue("Selector"), vIndex) = False Then
                                                If mAddMode = AppDispTreeInterface.AddMode.eAdd Or vIndex > 1 Then
                                                    Dim aSelector As String = .DataValue("Selector")
                                                    mCurrentTreeNode = mTreeCtrl.AddNode(aSearchTreeNode.Nodes, "Selector", .DataValue("Selector"), "Selector")
                                                Else
                                                    mCurrentTreeNode = mTreeCtrl.InsertNode(mInitialCurrentTreeNode.Index, aSearchTreeNode.Parent.Nodes, "Selector", .DataValue("Selector"), "Selector")
                                                    aLevel = mSetting.DataNoOfPath(mTreeCtrl.GetFullPathOfKey(mInitialCurrentTreeNode))
                                                    mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(mInitialCurrentTreeNode.Parent)).InsertThread(aLevel, mCurrentTreeNode.Name).AddIndex("i1", .DataValue("Selector"))
                                                End If
                                                Call SetFirstAddNode(mCurrentTreeNode)
                                                ' 設定ファイルの処理
                                                mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(mCurrentTreeNode)).AddIndex("i1", .DataValue("Selector"))
                                            Else
                                                mCurrentTreeNode = GetNodePosition(aSearchTreeNode, .DataValue("Selector"), vIndex)
                                            End If
                                            mCurrentTreeNode.ForeColor = GetColorInSettingType("ツリーのセレクタノード")
                                            'Selectorの詳細設定を読み込む
                                            ' 設定ファイルの処理
                                            Dim aCurrentSetting As DataClass
                                            ' Intermediate nodes get an empty property grid and
                                            ' their selector text, the same settings
                                            ' SelectorNodeProc writes for them.
                                            aCurrentSetting = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(mCurrentTreeNode)). _
                                                    CreateThread("SelectorType").CreateThread("grdCssProperty")
                                            aCurrentSetting.AddData("DataGridView", "Type")
                                            aCurrentSetting.CreateThread("List")

                                            aCurrentSetting = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(mCurrentTreeNode)). _
                                                CreateThread("SelectorType").CreateThread("txtSelector")
                                            aCurrentSetting.AddData("TextBox", "Type")
                                            aCurrentSetting.AddData(.DataValue("Selector"), "Text")
                                        End With
                                    End If
                                    ' A one-part chain returns vNodes at its first part without
                                    ' making a node. At the last part, the collection under the
                                    ' deepest node is returned, or vNodes if that node is still
                                    ' the base. vIndex, passed by reference, then tells the caller
                                    ' which level the comment sits on.
                                    If .Count = 1 Then
                                        Return vNodes
                                    ElseIf vIndex = .Count Then
                                        Dim aNode As DataClass
                                        aNode = .Thread(xKey)

                                        If vBaseNode Is mCurrentTreeNode Then
                                            Return vNodes
                                        End If
                                        Return mCurrentTreeNode.Nodes
                                    End If
                                    vIndex += 1
                                Next xKey
                            End With
                        End If
                    End With
                ElseIf .Thread(CStr(i)).DataValue("TagName") <> "#Comment" Then
                    ' An at-rule or excluded block comes first: the comment stays before it, in
                    ' vNodes, so the sheet keeps its order.
                    Exit For
                End If
            Next i
        End With

        Return vNodes
    End Function
#End Region
    ''' <summary>
    ''' Refreshes one node after its panel is edited. The key's trailing backslash is dropped, the
    ''' key's ending selects which form text box supplies the text, and the node's color is
    ''' reapplied. The "\Top" key is left alone. A key matching none of the four patterns leaves
    ''' aText empty, so the node's text is cleared.
    ''' </summary>
    Public Overrides Sub UpdateTreeNodeText(vPanelFullPathKey As String)
        Dim aText As String = ""
        If vPanelFullPathKey <> "\Top" Then
            Dim aNodePath As String = Regex.Replace(vPanelFullPathKey, "\\$", "")

            With mTreeCtrl
                If .GetNodeFromPath(aNodePath) IsNot Nothing Then
                    If Regex.Match(aNodePath, "Selector\d*$").Success Then
                        Dim aData As DataClass = New DataClass
                        aData.AddData(mForm.txtSelector.Text)
                        aText = mApp.FilterNodeText(aData.GetAllDataValue(" "))

                        .GetNodeFromPath(aNodePath).ForeColor = GetColorInSettingType("ツリーのセレクタノード")
                    ElseIf Regex.Match(aNodePath, "\\Comment\d*$").Success Then
                        aText = mApp.FilterNodeText(mForm.txtComment.Text)
                        .GetNodeFromPath(aNodePath).ForeColor = GetColorInSettingType("ツリーのコメントノード")
                    ElseIf Regex.Match(aNodePath, "\\AtRule\d*$").Success Then
                        aText = mApp.FilterNodeText(mForm.txtAtRule.Text)
                        .GetNodeFromPath(aNodePath).ForeColor = GetColorInSettingType("ツリーの@ルールノード")
                    ElseIf Regex.Match(aNodePath, "\\Exclusion\d*$").Success Then
                        aText = mApp.FilterNodeText(mForm.txtExclusion.Text)
                        .GetNodeFromPath(aNodePath).ForeColor = GetColorInSettingType("ツリーの解析除外文字ノード")
                    End If

                    ' The text is assigned only when it differs from the node's current text.
                    If .GetNodeFromPath(aNodePath).Text <> aText Then
                        .GetNodeFromPath(aNodePath).Text = aText
                    End If
                End If
            End With
        End If
    End Sub
#Region "データの読み込み"
#Region "属性リストの作成"
#Region "全ディスパッチ処理のサブルーチン"
    ''' <summary>
    ''' Returns Nothing; the CSS display builds no attribute table.
    ''' </summary>
    Public Overrides ReadOnly Property DispAttribute() As System.Collections.Hashtable
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' This overload builds nothing and returns Nothing; loads go through the DispTreeBeforeProc
    ''' that takes arguments and the parameterless DispTree.
    ''' </summary>
    Public Overloads Overrides Function DispTree(ByRef vFileName As String, _
                                                  ByRef vData As DataClass, _
                                                  ByRef vTreeNodes As TreeNodeCollection, _
                                                  ByRef vTreeNode As TreeNode, _
                                                  ByVal vFirstFlag As Boolean, _
                                                  Optional ByRef vIndex As Integer = -1) As TreeNode
        Return Nothing
    End Function
    ''' <summary>
    ''' This parameterless variant does nothing, so it leaves the parse data, targets and mode from
    ''' the last load in place.
    ''' </summary>
    Public Overrides Sub DispTreeBeforeProc()
    End Sub
    Public Overrides Sub SetDispAttributeList()
    End Sub
#End Region
    ''' <summary>
    ''' Walks from the grid's List thread up two levels to the SelectorType thread and returns its
    ''' txtSelector text, so the result is the selector, not the property rows.
    ''' </summary>
    Private Function GetAttributeFromDataClass(ByVal vData As DataClass) As String
        Dim aRtnData As DataClass = New DataClass
        Return vData.Parent.Parent.Thread("txtSelector").DataValue("Text")

    End Function
#End Region
#End Region
    ''' <summary>
    ''' BeginUpdate stops redraws while many nodes change, and UpdateGrid is raised for the
    ''' duration. The Finally block resets both, even on the early Exit Sub or on an exception.
    ''' </summary>
    Public Overrides Sub UpdateAllTreeNodeText(ByVal vPanelFullPathKey As String)
        Try
            mForm.TreeView1.BeginUpdate()
            mForm.UpdateGrid = True
            Dim aPath As String = vPanelFullPathKey
            ' ExistsOfPath is checked with a trailing backslash, while GetNode receives the key as
            ' given. A key with no settings leaves the tree untouched.
            If Microsoft.VisualBasic.Right(aPath, 1) <> "\" Then
                aPath = aPath + "\"
            End If
            If Not mSetting.ExistsOfPath(aPath) Then
                Exit Sub
            End If

            mApp.SetTreeDispLength()
            Call UpdateAllTreeNodeText_Sub(mTreeCtrl.GetNode(vPanelFullPathKey))

        Catch ex As Exception
            Throw ex
        Finally
            mForm.UpdateGrid = False
            mForm.TreeView1.EndUpdate()
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the text and color of vNode and every descendant, depth first, from the settings
    ''' thread at each node's key; a Nothing node means the Top node. The thread name is tested with
    ''' unanchored patterns in this order: Selector, Top, Comment, AtRule, Exclusion. A name that
    ''' matches none of them clears the node's text.
    ''' </summary>
    Private Sub UpdateAllTreeNodeText_Sub(ByVal vNode As TreeNode)
        Dim aText As String = ""
        Dim aCurrentNode As TreeNode = vNode

        If vNode Is Nothing Then
            aCurrentNode = mTreeCtrl.GetNodeFromPath("\Top")
        End If

        With mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(aCurrentNode))

            Dim aPath As String = .Name
            ' The selector node's text comes from its txtSelector value, reached through the
            ' grid's List thread by GetAttributeFromDataClass.
            If Regex.Match(aPath, "Selector\d*").Success Then
                aText = mApp.FilterNodeText(GetAttributeFromDataClass(.Thread("SelectorType").Thread("grdCssProperty").Thread("List")))

                vNode.ForeColor = GetColorInSettingType("ツリーのセレクタノード")
            ElseIf Regex.Match(aPath, "Top").Success Then
                ' The top node shows the open file's name, or "トップノード" when no file path is set,
                ' which is the same fallback text ReIndexSub indexes.
                If mApp.OpenFilePath <> "" Then
                    aText = System.IO.Path.GetFileName(mApp.OpenFilePath)
                Else
                    aText = "トップノード"
                End If
            ElseIf Regex.Match(aPath, "Comment\d*").Success Then
                aText = mApp.FilterNodeText(.Thread("CommentType").Thread("txtComment").DataValue("Text"))
                vNode.ForeColor = GetColorInSettingType("ツリーのコメントノード")
            ElseIf Regex.Match(aPath, "AtRule\d*").Success Then
                aText = mApp.FilterNodeText(.Thread("AtRuleType").Thread("txtAtRule").DataValue("Text"))
                vNode.ForeColor = GetColorInSettingType("ツリーの@ルールノード")
            ElseIf Regex.Match(aPath, "Exclusion\d*").Success Then
                aText = mApp.FilterNodeText(.Thread("ExclusionType").Thread("txtExclusion").DataValue("Text"))
                vNode.ForeColor = GetColorInSettingType("ツリーの解析除外文字ノード")
            End If

            aCurrentNode.Text = aText

        End With

        For Each aChildNode As TreeNode In aCurrentNode.Nodes
            Call UpdateAllTreeNodeText_Sub(aChildNode)
        Next aChildNode
    End Sub
    ''' <summary>
    ''' Reads the color named vName from the color list of the setting type selected in
    ''' ToolStripWriteSetting, and returns black when ExistsSettingType gives an empty name. "FF" is
    ''' prefixed as an opaque alpha to the hex TargetColor. For example, "FF0000" becomes
    ''' "FFFF0000", which Convert.ToInt32 with base 16 reads as a negative Int32, and FromArgb turns
    ''' into opaque red.
    ''' </summary>
    Public Overrides Function GetColorInSettingType(ByVal vName As String) As Color
        Dim aSettingTypeName As String = mApp.ExistsSettingType(mForm.ToolStripWriteSetting.Text)
        Dim aColor As Color = Color.Black

        If aSettingTypeName.Length > 0 Then
            With ModuleMain.gConfig.ThreadOfPath("\Home\Css\SettingTypeList\").Thread(aSettingTypeName). _
                                    Thread("CssSettingTypeType").Thread("livCssColorList").Thread("ListViewItem").Thread(vName). _
                                    Thread("SubItem")
                aColor = Color.FromArgb(Convert.ToInt32("FF" + .DataValue("TargetColor"), 16))
            End With
        End If

        Return aColor
    End Function

    Public Overrides Sub CollapseNodeSpecified(aTreeNode As TreeNode)
        ' ディスパッチ時のイベントは特に設定しない（何もしない）
    End Sub
End Class
