''' <summary>
''' Mirrors a TreeView into TreeData and back. TreeData is the container of the top nodes that
''' are saved: each node is a child thread keyed by the node Name, holding the node values
''' (Name, Text, Tag, ImageKey, SelectedImageKey, Checked, Expanded, Selected and ThreadType
''' "Node") and the threads of its child nodes. Other threads in a node thread (panel data) are
''' left as they are by Save, and are not turned into nodes by Load.
''' </summary>
Public Class TreeViewSaveLoadClass
    Public Enum eCreateMode
        Normal
        Insert
        Add
    End Enum
    Private mTreeView As TreeView
    Private mTreeData As New DataClass
    ''' <summary>
    ''' Node set to be selected by LoadSelectedNode, found by the last Load.
    ''' </summary>
    Private mSelectedNode As TreeNode = Nothing
    ''' <summary>
    ''' Key paths (node Names joined by "\") of the nodes that were expanded.
    ''' </summary>
    Private mExpandedPath As New ArrayList
    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '       Parameters  vTreeView   対象ツリービュー
    '-----------------------------------------------------------------------
    Public Sub New(ByVal vTreeView As TreeView)
        mTreeView = vTreeView
    End Sub
    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public Property TreeData As DataClass
        Get
            Return mTreeData
        End Get
        Set(value As DataClass)
            mTreeData = value
        End Set
    End Property
    '-----------------------------------------------------------------------
    '   [Sub] Save          ツリー(Nothing)またはvNode以下をTreeDataに保存
    '-----------------------------------------------------------------------
    Public Sub Save(Optional ByVal vNode As TreeNode = Nothing)
        If vNode Is Nothing Then
            For Each xNode As TreeNode In mTreeView.Nodes
                SaveNode(xNode, mTreeData.CreateThread(xNode.Name), True)
            Next
        Else
            SaveNode(vNode, mTreeData.CreateThread(vNode.Name), True)
        End If
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] SaveWithOutTarget vNodeの子ノード以下をTreeDataに保存
    '-----------------------------------------------------------------------
    Public Sub SaveWithOutTarget(ByVal vNode As TreeNode)
        For Each xNode As TreeNode In vNode.Nodes
            SaveNode(xNode, mTreeData.CreateThread(xNode.Name), True)
        Next
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] SaveNode      ノードの値をvDataに保存
    '       Parameters  vFlag   True: 子ノードも保存する
    '-----------------------------------------------------------------------
    Public Sub SaveNode(ByVal vNode As TreeNode, ByVal vData As DataClass, ByVal vFlag As Boolean)
        With vData
            .AddData("Node", "ThreadType")
            .AddData(vNode.Name, "Name")
            .AddData(vNode.Text, "Text")
            .AddData(CStr(vNode.Tag), "Tag")
            .AddData(vNode.ImageKey, "ImageKey")
            .AddData(vNode.SelectedImageKey, "SelectedImageKey")
            .AddData(CStr(vNode.Checked), "Checked")
            .AddData(CStr(vNode.IsExpanded), "Expanded")
            .AddData(CStr(vNode.IsSelected), "Selected")
        End With
        If vFlag Then
            Dim xNames As New List(Of String)
            For Each xNode As TreeNode In vNode.Nodes
                SaveNode(xNode, vData.CreateThread(xNode.Name), True)
                xNames.Add(xNode.Name)
            Next
            ' The node threads take the nodes' order, in the places they hold: a thread made
            ' before its node was saved (a settings panel, InsertThread) would load elsewhere.
            Dim xKeys As New List(Of String)
            For Each xKey As String In vData.Key
                If xNames.Contains(xKey) Then xKeys.Add(xKey)
            Next
            If xKeys.Count = xNames.Count Then
                For xNo As Integer = 0 To xKeys.Count - 1
                    If xKeys(xNo) <> xNames(xNo) Then
                        vData.SwapData(xKeys(xNo), xNames(xNo))
                        xKeys(xKeys.IndexOf(xNames(xNo))) = xKeys(xNo)
                        xKeys(xNo) = xNames(xNo)
                    End If
                Next
            End If
        End If
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Load          TreeDataからノードを作成
    '       Normal: as top nodes of the tree view (vNode is Nothing)
    '       Add:    as the last children of vNode
    '       Insert: in front of vNode, under vNode's parent
    '-----------------------------------------------------------------------
    Public Sub Load(ByVal vNode As TreeNode, ByVal vMode As eCreateMode)
        Dim xNodes As TreeNodeCollection
        Dim xIndex As Integer = -1
        mSelectedNode = Nothing
        Select Case vMode
            Case eCreateMode.Add
                ' No node: the saved nodes become root nodes again (undo of a whole Top).
                If vNode Is Nothing Then
                    xNodes = mTreeView.Nodes
                Else
                    xNodes = vNode.Nodes
                End If
            Case eCreateMode.Insert
                If vNode.Parent Is Nothing Then
                    xNodes = mTreeView.Nodes
                Else
                    xNodes = vNode.Parent.Nodes
                End If
                xIndex = vNode.Index
            Case Else
                xNodes = mTreeView.Nodes
        End Select
        LoadNodes(mTreeData, xNodes, xIndex)
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] LoadNodes     vDataのノードスレッドをvNodesに作成(vIndex=-1は末尾)
    '-----------------------------------------------------------------------
    Private Sub LoadNodes(ByVal vData As DataClass, ByVal vNodes As TreeNodeCollection, ByVal vIndex As Integer)
        Dim xIndex As Integer = vIndex
        For Each xKey As String In vData.Key
            If vData.DataType(xKey) = DataClass.eDataType.Thread AndAlso vData.Thread(xKey).DataValue("ThreadType") = "Node" Then
                With vData.Thread(xKey)
                    Dim xNode As New TreeNode(.DataValue("Text"))
                    xNode.Name = xKey
                    xNode.Tag = .DataValue("Tag")
                    xNode.ImageKey = .DataValue("ImageKey")
                    xNode.SelectedImageKey = .DataValue("SelectedImageKey")
                    xNode.Checked = (.DataValue("Checked") = "True")
                    If xIndex = -1 Then
                        vNodes.Add(xNode)
                    Else
                        vNodes.Insert(xIndex, xNode)
                        xIndex += 1
                    End If
                    LoadNodes(vData.Thread(xKey), xNode.Nodes, -1)
                    ' Expanded after the children exist.
                    If .DataValue("Expanded") = "True" Then
                        xNode.Expand()
                    End If
                    If .DataValue("Selected") = "True" Then
                        mSelectedNode = xNode
                    End If
                End With
            End If
        Next
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] LoadSelectedNode  前回のLoadで選択状態だったノードを選択
    '-----------------------------------------------------------------------
    Public Sub LoadSelectedNode()
        If mSelectedNode IsNot Nothing Then
            mTreeView.SelectedNode = mSelectedNode
        End If
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] SaveTreeViewExpanded  vNodes以下の展開状態を記録
    '       Nodes are remembered by key path, so a node replaced by a clone of the same name
    '       at the same place (SwapNode) is found again.
    '-----------------------------------------------------------------------
    Public Sub SaveTreeViewExpanded(ByVal vNodes As TreeNodeCollection)
        For Each xNode As TreeNode In vNodes
            If xNode.IsExpanded Then
                mExpandedPath.Add(GetPathOfNode(xNode))
            End If
            SaveTreeViewExpanded(xNode.Nodes)
        Next
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] LoadTreeViewExpanded  記録した展開状態を戻す
    '-----------------------------------------------------------------------
    Public Sub LoadTreeViewExpanded()
        For Each xPath As String In mExpandedPath
            Dim xNode As TreeNode = GetNodeOfPath(xPath)
            If xNode IsNot Nothing Then
                xNode.Expand()
            End If
        Next
        mExpandedPath.Clear()
    End Sub
    Private Function GetPathOfNode(ByVal vNode As TreeNode) As String
        If vNode.Parent Is Nothing Then
            Return "\" & vNode.Name
        Else
            Return GetPathOfNode(vNode.Parent) & "\" & vNode.Name
        End If
    End Function
    Private Function GetNodeOfPath(ByVal vPath As String) As TreeNode
        Dim xNodes As TreeNodeCollection = mTreeView.Nodes
        Dim xNode As TreeNode = Nothing
        For Each xName As String In vPath.Substring(1).Split("\"c)
            xNode = xNodes(xName)
            If xNode Is Nothing Then Return Nothing
            xNodes = xNode.Nodes
        Next
        Return xNode
    End Function

End Class
