' Ties a WinForms TreeView to a set of registered panels and to a hierarchical DataClass settings
' store. Each node's kind decides which panel is shown, and that panel's control values are saved
' and loaded under the node's key path. RegisterNode supplies the image keys and the type string
' that AddNodeSub puts in each new node's Tag, and RegisterPanel maps the same type string to a
' panel. ChangePanel saves the previously shown panel, then loads the selected node's data, and it
' tracks the last path in mPreviousPanelFullPathKey. The copy, move, remove, export and import
' methods keep tree nodes and settings threads in step by addressing both with the backslash path
' built from node Names.
Imports System.Text.RegularExpressions

Public Class TreeAndPanelContorlClass
    ''' <summary>
    ''' Control that ErrorFocus later focuses. SetFocus clears it after use, so it has to be set
    ''' again before each ErrorFocus call.
    ''' </summary>
    Public Property ControlOfError As Control
        Get
            Return mControlOfError
        End Get
        Set(value As Control)
            mControlOfError = value
        End Set
    End Property
    Private mControlOfError As Control
    ''' <summary>
    ''' HideSelection is turned off so the selected node stays highlighted while focus is in a panel
    ''' control. The control saver is not created here, so CreateControlSaveLoad or the Ctrl
    ''' property must be used before any panel is saved or loaded.
    ''' </summary>
    Public Sub New(ByVal vForm As Form, ByVal vTreeView As TreeView)
        mForm = vForm
        mTreeView = vTreeView
        mTree = New TreeViewSaveLoadClass(mTreeView)
        mTreeView.HideSelection = False
    End Sub
    Private mForm As Form
    Private mTreeView As TreeView
    ''' <summary>
    ''' Node kind registry filled by RegisterNode. It holds one thread per kind key with ImageKey,
    ''' SelectImageKey and Type, and AddNodeSub reads it.
    ''' </summary>
    Private mPropertyData As New DataClass
    ''' <summary>
    ''' Maps a type string, the value AddNodeSub stores in a node's Tag, to its panel. Panels are
    ''' looked up by node.Tag, so every type used on nodes needs a registered panel.
    ''' </summary>
    Private mPanelList As New Collections.Hashtable
    ''' <summary>
    ''' Prefix for generated node keys when AddNode or InsertNode get an empty sub key.
    ''' </summary>
    Private mBaseKeyName As String = "Key"
    Public Property BaseKeyName As String
        Set(value As String)
            mBaseKeyName = value
        End Set
        Get
            Return mBaseKeyName
        End Get
    End Property
    ''' <summary>
    ''' Declared WithEvents, so assigning a new saver through Ctrl or CreateControlSaveLoad hooks
    ''' its custom load and save events to the forwarding handlers near the end of the class.
    ''' </summary>
    Private WithEvents mCtrl As CtrlSaveLoadClass
    Public Property Ctrl As CtrlSaveLoadClass
        Set(value As CtrlSaveLoadClass)
            mCtrl = value
        End Set
        Get
            Return mCtrl
        End Get
    End Property
    ''' <summary>
    ''' Key path of the panel last shown by ChangePanel or ShowPanel. ChangePanel saves into this
    ''' path before loading another panel, and RemovePanel resets it when the data at this path is
    ''' removed.
    ''' </summary>
    Private mPreviousPanelFullPathKey As String = ""
    Public Property PreviousPanelFullPathKey As String
        Set(value As String)
            mPreviousPanelFullPathKey = value
        End Set
        Get
            Return mPreviousPanelFullPathKey
        End Get
    End Property
    ''' <summary>
    ''' Suffix counter shared by every AddNode and InsertNode call. It only grows until ResetNodeNo
    ''' is called, so generated keys keep climbing across collections.
    ''' </summary>
    Private mNodeNo As Integer = 0
    ''' <summary>
    ''' Saver bound to the same tree. ComparePanel uses it to add the selected node's tree data to
    ''' the comparison copy.
    ''' </summary>
    Private mTree As TreeViewSaveLoadClass
    Public Sub ResetNodeNo()
        mNodeNo = 0
    End Sub
    ''' <summary>
    ''' Returns the children of the node at the path. A path that resolves to no node returns the
    ''' root collection, so additions fall back to the top level.
    ''' </summary>
    Public Function GetNodes(ByVal vFullPathKey As String) As TreeNodeCollection
        If GetNodeFromPath(vFullPathKey) IsNot Nothing Then
            Return GetNodeFromPath(vFullPathKey).Nodes
        Else
            Return mTreeView.Nodes
        End If
    End Function
    ''' <summary>
    ''' Returns the collection that holds vNode itself, which is its sibling list. Top-level nodes
    ''' have no Parent, so the tree's root collection is used for them.
    ''' </summary>
    Private Function GetNodes(ByVal vNode As TreeNode) As TreeNodeCollection
        If vNode.Parent Is Nothing Then
            Return mTreeView.Nodes
        Else
            Return vNode.Parent.Nodes
        End If
    End Function
    Public Function GetNode(ByVal vFullPathKey As String) As TreeNode
        If GetNodeFromPath(vFullPathKey) IsNot Nothing Then
            Return GetNodeFromPath(vFullPathKey)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Walks up from the parent to the ancestor whose Level equals vLevel. If the top is reached
    ''' first, or vTreeNode is itself a root, the original node is returned. Example: a level-3 node
    ''' with vLevel 1 returns its grandparent, and with vLevel 3 no ancestor matches, so the node
    ''' itself comes back.
    ''' </summary>
    Public Function GetNode(ByVal vTreeNode As TreeNode, ByVal vLevel As Integer) As TreeNode
        If vTreeNode.Parent Is Nothing Then
            Return vTreeNode
        Else
            Dim wTreeNode As TreeNode = vTreeNode.Parent
            While wTreeNode.Level <> vLevel
                If wTreeNode.Parent Is Nothing Then
                    Return vTreeNode
                End If
                wTreeNode = wTreeNode.Parent
            End While
            Return wTreeNode
        End If
    End Function
    ''' <summary>
    ''' Registering an existing key replaces the earlier panel instead of failing on a duplicate
    ''' Hashtable key.
    ''' </summary>
    Public Sub RegisterPanel(ByVal vKey As String, ByVal vPanel As Panel)
        With mPanelList
            If .ContainsKey(vKey) = True Then
                .Item(vKey) = vPanel
            Else
                .Add(vKey, vPanel)
            End If
        End With
    End Sub
    ''' <summary>
    ''' The previous panel must be saved before the new load, because its controls still hold the
    ''' user's edits. The save is skipped when the previous path no longer names a node, for example
    ''' after that node was removed. eInitializePanel runs before the load and eLoadAfter runs after
    ''' it.
    ''' </summary>
    Public Sub ChangePanel(ByVal vForm As Form, ByVal vNode As TreeNode, ByVal vData As DataClass)
        ''全てのパネルを見えなくする
        Call DisableAllPanel()
        ''要素パネルを見える様に
        CType(mPanelList.Item(vNode.Tag), Panel).Visible = True
        If GetNodeFromPath(mPreviousPanelFullPathKey) IsNot Nothing Then
            ''前回のパネルの保存
            Call SavePanel(vData.CreateThreadOfPath(mPreviousPanelFullPathKey, DataClass.eKeyType.Name), mPreviousPanelFullPathKey)
        End If
        RaiseEvent eInitializePanel(vNode.Tag, vNode)
        ''パネルから読み込み
        Call LoadPanel(vForm, vData.CreateThreadOfPath(GetFullPathOfKey(vNode), DataClass.eKeyType.Name), GetFullPathOfKey(vNode))
        RaiseEvent eLoadAfter(vNode.Tag, vNode)
        ' Recorded last, so the next ChangePanel knows where to save this panel's values.
        mPreviousPanelFullPathKey = GetFullPathOfKey(vNode)
    End Sub
    ''' <summary>
    ''' Same sequence as ChangePanel but without saving, so values still in the previously shown
    ''' panel are not written back.
    ''' </summary>
    Public Sub ShowPanel(ByVal vForm As Form, ByVal vNode As TreeNode, ByVal vData As DataClass)
        ''全てのパネルを見えなくする
        Call DisableAllPanel()
        ''要素パネルを見える様に
        CType(mPanelList.Item(vNode.Tag), Panel).Visible = True
        RaiseEvent eInitializePanel(vNode.Tag, vNode)
        ''パネルから読み込み
        Call LoadPanel(vForm, vData.CreateThreadOfPath(GetFullPathOfKey(vNode), DataClass.eKeyType.Name), GetFullPathOfKey(vNode))
        RaiseEvent eLoadAfter(vNode.Tag, vNode)
        mPreviousPanelFullPathKey = GetFullPathOfKey(vNode)
    End Sub
    Public Sub CreateControlSaveLoad(ByVal vForm As Form)
        mCtrl = New CtrlSaveLoadClass(vForm)
    End Sub
    ''' <summary>
    ''' Saves the panel of vNode's type into the thread that CreateThreadOfPath returns for the
    ''' node's key path.
    ''' </summary>
    Public Sub SavePanelOfSelectedNode(ByVal vForm As Form, ByVal vData As DataClass, ByVal vNode As TreeNode)
        Call SavePanel(vData.CreateThreadOfPath(GetFullPathOfKey(vNode), DataClass.eKeyType.Name), GetFullPathOfKey(vNode))
    End Sub
    ''' <summary>
    ''' Does nothing for an empty path or for one that no longer names a node. Otherwise the node's
    ''' Tag picks both the group name passed to the saver and the panel whose controls are saved.
    ''' </summary>
    Public Sub SavePanel(ByVal vData As DataClass, ByVal vFullPathKey As String)
        If vFullPathKey.Length = 0 Then Exit Sub
        If GetNodeFromPath(vFullPathKey) Is Nothing Then Exit Sub
        Dim wName As String = GetNodeFromPath(vFullPathKey).Tag
        mCtrl.Save(vData, wName, CType(mPanelList.Item(wName), Panel).Controls)
    End Sub
    ''' <summary>
    ''' Builds a before and after pair for eComparePanel. The before side is the stored thread at
    ''' vNode's path. The after side is a separate DataClass filled with the panel's current control
    ''' values and the selected node's tree data at the same path.
    ''' </summary>
    Public Sub ComparePanel(ByVal vData As DataClass, ByVal vNode As TreeNode)
        ''比較元データを抜き出し
        Dim wData1 As DataClass = vData.ThreadOfPath(GetFullPathOfKey(vNode))
        Dim wKey As String = vNode.Tag
        Dim wMem As New DataClass
        ''比較先にメモリに保存
        mCtrl.Save(wMem.CreateThreadOfPath(GetFullPathOfKey(vNode), DataClass.eKeyType.Name), wKey, CType(mPanelList.Item(wKey), Panel).Controls)
        mTree.SaveNode(mTreeView.SelectedNode, wMem.CreateThreadOfPath(GetFullPathOfKey(vNode), DataClass.eKeyType.Name), True)
        RaiseEvent eComparePanel(wData1, wMem.ThreadOfPath(GetFullPathOfKey(vNode)))
    End Sub
    ''' <summary>
    ''' Here a node's data is addressed by its path plus a trailing backslash. After removal the
    ''' last-shown record is reset when it matches, so a later ChangePanel finds no node for the
    ''' empty path and skips its save.
    ''' </summary>
    Public Sub RemovePanel(ByVal vData As DataClass, ByVal vFullPathKey As String)
        If vFullPathKey.Length = 0 Then Exit Sub
        With vData
            If .ExistsOfPath(vFullPathKey & "\") = True Then
                .ThreadOfPath(vFullPathKey & "\").Clear()
                .RemoveDataOfPath(vFullPathKey & "\")
                If mPreviousPanelFullPathKey = vFullPathKey Then
                    mPreviousPanelFullPathKey = ""
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Removes the settings data, then the tree node at the same path. The path must name an
    ''' existing node, since GetNode returns Nothing otherwise.
    ''' </summary>
    Public Sub RemoveNodeAndPanel(ByVal vData As DataClass, ByVal vFullPathKey As String)
        Call RemovePanel(vData, vFullPathKey)
        GetNode(vFullPathKey).Remove()
    End Sub
    ''' <summary>
    ''' Unlike RemovePanel, this only empties the thread; the entry itself and
    ''' PreviousPanelFullPathKey are left in place.
    ''' </summary>
    Public Sub RemovePanelWithOutTargetNode(ByVal vData As DataClass, ByVal vFullPathKey As String)
        If vFullPathKey.Length = 0 Then Exit Sub
        With vData
            If .ExistsOfPath(vFullPathKey & "\") = True Then
                .ThreadOfPath(vFullPathKey & "\").Clear()
            End If
        End With
    End Sub
    Public Sub RemoveNodeAndPanelWithOutTargetNode(ByVal vData As DataClass, ByVal vFullPathKey As String)
        Call RemovePanelWithOutTargetNode(vData, vFullPathKey)
        ' The children are copied to a list first, because removing nodes while enumerating the
        ' live Nodes collection would change it mid-loop.
        For Each wTreeNode As TreeNode In GetNode(vFullPathKey).Nodes.Cast(Of TreeNode)().ToList()
            wTreeNode.Remove()
        Next
    End Sub
    ''' <summary>
    ''' Only an empty path is guarded here, unlike SavePanel. A non-empty path must name an existing
    ''' node, whose Tag chooses the group name and the panel to fill.
    ''' </summary>
    Public Sub LoadPanel(ByVal vForm As Form, ByVal vData As DataClass, ByVal vFullPathKey As String)
        If vFullPathKey.Length = 0 Then Exit Sub
        Dim wName As String = GetNodeFromPath(vFullPathKey).Tag
        mCtrl.Load(vData, wName, CType(mPanelList.Item(wName), Panel).Controls)
    End Sub
    Private Sub DisableAllPanel()
        For Each wPanels As DictionaryEntry In mPanelList
            CType(wPanels.Value, Panel).Visible = False
        Next wPanels
    End Sub
    ''' <summary>
    ''' Docking every registered panel to Fill makes them share one area, so the visibility switch
    ''' in ChangePanel and ShowPanel works as a page change.
    ''' </summary>
    Public Sub FillAllPanel()
        For Each wPanels As DictionaryEntry In mPanelList
            CType(wPanels.Value, Panel).Dock = DockStyle.Fill
        Next wPanels
    End Sub
    ''' <summary>
    ''' An empty vSelectImageKey reuses vImageKey for the selected image. vType becomes the Tag of
    ''' nodes of this kind and must match a RegisterPanel key for the panel methods to work.
    ''' </summary>
    Public Sub RegisterNode(ByVal vKey As String, ByVal vType As String, ByVal vImageKey As String, Optional ByVal vSelectImageKey As String = "")
        Dim wSelectImageKey As String = vSelectImageKey
        If vSelectImageKey = "" Then wSelectImageKey = vImageKey
        Dim wData As DataClass = mPropertyData.CreateThread(vKey)
        wData.AddData(vImageKey, "ImageKey")
        wData.AddData(wSelectImageKey, "SelectImageKey")
        wData.AddData(vType, "Type")
    End Sub
    ''' <summary>
    ''' The index -1 tells AddNodeSub to append rather than insert.
    ''' </summary>
    Public Function AddNode(ByVal vNodes As TreeNodeCollection,
                            ByVal vKey As String,
                            ByVal vText As String,
                            ByVal vSubKey As String) As TreeNode
        Return AddNodeSub(-1, vNodes, vKey, vText, vSubKey)
    End Function
    Public Function InsertNode(ByVal vIndex As Integer,
                               ByVal vNodes As TreeNodeCollection,
                               ByVal vKey As String,
                               ByVal vText As String,
                               ByVal vSubKey As String) As TreeNode
        Return AddNodeSub(vIndex, vNodes, vKey, vText, vSubKey)
    End Function
    ''' <summary>
    ''' Returns Nothing when vKey was never registered. The key is vSubKey, or BaseKeyName when
    ''' vSubKey is empty, and a counter number is added only if that key is taken. Example: with
    ''' "Key" and "Key0" present and the counter at 0, "Key0" is taken, the counter moves to 1, and
    ''' the new key is "Key1".
    ''' </summary>
    Private Function AddNodeSub(ByVal vIndex As Integer,
                                ByVal vNodes As TreeNodeCollection,
                                ByVal vKey As String,
                                ByVal vText As String,
                                ByVal vSubKey As String) As TreeNode
        Dim wTreeNode As TreeNode = Nothing
        If mPropertyData.Exists(vKey) = False Then Return wTreeNode
        Dim wKey As String
        Dim wBaseNodeKey As String
        If vSubKey.Length > 0 Then
            wBaseNodeKey = vSubKey
        Else
            wBaseNodeKey = mBaseKeyName
        End If
        With mTreeView
            If vNodes.ContainsKey(wBaseNodeKey) = True Then
                Do While vNodes.ContainsKey(wBaseNodeKey & mNodeNo)
                    mNodeNo += 1
                Loop
                wKey = wBaseNodeKey & mNodeNo
            Else
                wKey = wBaseNodeKey
            End If
        End With
        If vIndex = -1 Then
            wTreeNode = vNodes.Add(wKey, vText, mPropertyData.Thread(vKey).DataValue("ImageKey"), mPropertyData.Thread(vKey).DataValue("SelectImageKey"))
        Else
            wTreeNode = vNodes.Insert(vIndex, wKey, vText, mPropertyData.Thread(vKey).DataValue("ImageKey"), mPropertyData.Thread(vKey).DataValue("SelectImageKey"))
        End If
        ' The kind's Type string goes into Tag, which the panel methods use as both the panel key
        ' and the group key.
        wTreeNode.Tag = mPropertyData.Thread(vKey).DataValue("Type")
        Return wTreeNode
    End Function
    ''' <summary>
    ''' Inner makes the moved node the last child of the target. Front inserts it just before the
    ''' target among the target's siblings.
    ''' </summary>
    Public Enum eNodeLocation
        Inner
        Front
    End Enum
    ''' <summary>
    ''' Checks only the Name of direct children. A free base is returned as is; otherwise numbers
    ''' from 1 are tried. Example: with "Item" and "Item1" present, "Item2" is returned.
    ''' </summary>
    Public Function GetUniqueNameOfNo(ByVal vNodes As TreeNodeCollection, ByVal vBaseName As String) As String
        Dim wNo As Integer = 1
        If ExistsUniqueName(vNodes, vBaseName) = False Then
            Return vBaseName
        Else
            Do While ExistsUniqueName(vNodes, vBaseName & wNo) = True
                wNo += 1
            Loop
            Return vBaseName & wNo
        End If
    End Function
    ''' <summary>
    ''' Same numbering, but a name counts as taken anywhere in the subtree below vNodes.
    ''' </summary>
    Public Function GetUniqueNameOfNoInAllNode(ByVal vNodes As TreeNodeCollection, ByVal vBaseName As String) As String
        Dim wNo As Integer = 1
        If ExistsUniqueNameInAllNode(vNodes, vBaseName) = False Then
            Return vBaseName
        Else
            Do While ExistsUniqueNameInAllNode(vNodes, vBaseName & wNo) = True
                wNo += 1
            Loop
            Return vBaseName & wNo
        End If
    End Function
    ''' <summary>
    ''' Compares Name, which is the key, not the displayed Text, and stops at the first match.
    ''' </summary>
    Public Function ExistsUniqueName(ByVal vNodes As TreeNodeCollection, ByVal vName As String) As Boolean
        For Each wNode As TreeNode In vNodes
            If wNode.Name = vName Then
                Return True
            End If
        Next wNode
        Return False
    End Function
    Public Function ExistsUniqueNameInAllNode(ByVal vNodes As TreeNodeCollection, ByVal vName As String) As Boolean
        Dim wArray As ArrayList = GetAllNodes(vNodes)
        For Each wNode As TreeNode In wArray
            If wNode.Name = vName Then
                Return True
            End If
        Next wNode
        Return False
    End Function
    ''' <summary>
    ''' With vMustNo True, the default, a number is always appended, even when the base is free.
    ''' Example: with only "Item1" present and base "Item", True gives "Item2" and False gives
    ''' "Item".
    ''' </summary>
    Public Function GetUniqueTextOfNo(ByVal vNodes As TreeNodeCollection, ByVal vBaseText As String, Optional ByVal vMustNo As Boolean = True) As String
        Dim wNo As Integer = 1
        If vMustNo = False And ExistsUniqueText(vNodes, vBaseText) = False Then
            Return vBaseText
        Else
            Do While ExistsUniqueText(vNodes, vBaseText & wNo) = True
                wNo += 1
            Loop
            Return vBaseText & wNo
        End If
    End Function
    ''' <summary>
    ''' Like GetUniqueTextOfNo, but Text is checked throughout the subtree below vNodes.
    ''' </summary>
    Public Function GetUniqueTextOfNoInAllNode(ByVal vNodes As TreeNodeCollection, ByVal vBaseText As String, Optional ByVal vMustNo As Boolean = True) As String
        Dim wNo As Integer = 1
        If vMustNo = False And ExistsUniqueTextInAllNode(vNodes, vBaseText) = False Then
            Return vBaseText
        Else
            Do While ExistsUniqueTextInAllNode(vNodes, vBaseText & wNo) = True
                wNo += 1
            Loop
            Return vBaseText & wNo
        End If
    End Function
    Public Function ExistsUniqueText(ByVal vNodes As TreeNodeCollection, ByVal vBaseText As String) As Boolean
        For Each wNode As TreeNode In vNodes
            If wNode.Text = vBaseText Then
                Return True
            End If
        Next wNode
        Return False
    End Function
    Public Function ExistsUniqueTextInAllNode(ByVal vNodes As TreeNodeCollection, ByVal vBaseText As String) As Boolean
        Dim wArray As ArrayList = GetAllNodes(vNodes)
        For Each wNode As TreeNode In wArray
            If wNode.Text = vBaseText Then
                Return True
            End If
        Next wNode
        Return False
    End Function
    ''' <summary>
    ''' Returns a depth-first, pre-order list in which each node comes before its descendants.
    ''' </summary>
    Public Function GetAllNodes(ByVal vNodes As TreeNodeCollection) As ArrayList
        Dim wArray As New ArrayList
        For Each wNode As TreeNode In vNodes
            wArray.Add(wNode)
            If wNode.GetNodeCount(False) > 0 Then
                wArray.AddRange(GetAllNodes(wNode.Nodes))
            End If
        Next wNode
        Return wArray
    End Function
    ''' <summary>
    ''' Pre-order list that starts with vTreeNode itself.
    ''' </summary>
    Public Function GetAllNodesWithNode(ByVal vTreeNode As TreeNode) As ArrayList
        Dim wArray As New ArrayList
        With vTreeNode
            wArray.Add(vTreeNode)
            For Each wNode As TreeNode In .Nodes
                wArray.AddRange(GetAllNodesWithNode(wNode))
            Next wNode
        End With
        Return wArray
    End Function
    ''' <summary>
    ''' Also descends into unchecked nodes, so checked descendants of an unchecked parent are still
    ''' listed.
    ''' </summary>
    Public Function GetCheckedNodeList(ByVal vTreeNode As TreeNode) As ArrayList
        Dim wArray As New ArrayList
        With vTreeNode
            If vTreeNode.Checked = True Then
                wArray.Add(vTreeNode)
            End If
            For Each wNode As TreeNode In .Nodes
                wArray.AddRange(GetCheckedNodeList(wNode))
            Next wNode
        End With
        Return wArray
    End Function
    Public Sub CheckAllNode(ByVal vTreeNode As TreeNode)
        With vTreeNode
            vTreeNode.Checked = True
            For Each wNode As TreeNode In .Nodes
                CheckAllNode(wNode)
            Next wNode
        End With
    End Sub
    Public Sub UnCheckAllNode(ByVal vTreeNode As TreeNode)
        With vTreeNode
            vTreeNode.Checked = False
            For Each wNode As TreeNode In .Nodes
                UnCheckAllNode(wNode)
            Next wNode
        End With
    End Sub
    Public Sub ExpandAllNode(ByVal vTreeNode As TreeNode)
        vTreeNode.ExpandAll()
    End Sub
    Public Sub CollapseAllNode(ByVal vTreeNode As TreeNode)
        ' Collapse(False) also collapses every descendant, so reopening the node shows only its
        ' first level.
        vTreeNode.Collapse(False)
    End Sub
    ''' <summary>
    ''' Re-inserts a clone of vTreeNode2 after vTreeNode1 when vTreeNode1 has the higher index, and
    ''' before it otherwise. Example: with siblings A, B, C, SwapNode(C, A) removes A, C drops to
    ''' index 1, and the clone goes to index 2, giving B, C, A. SwapNode(A, C) gives C, A, B. Both
    ''' nodes need a parent node.
    ''' </summary>
    Public Sub SwapNode(ByVal vTreeNode1 As TreeNode, ByVal vTreeNode2 As TreeNode)
        ' The expanded state is read before the original leaves the tree and is then reapplied to
        ' the clone.
        Dim wExpanded As Boolean = vTreeNode2.IsExpanded
        Dim wNode As TreeNode = vTreeNode2.Clone
        If vTreeNode1.Index > vTreeNode2.Index Then
            vTreeNode2.Parent.Nodes.Remove(vTreeNode2)
            vTreeNode1.Parent.Nodes.Insert(vTreeNode1.Index + 1, wNode)
            If wExpanded = True Then
                wNode.Expand()
            End If
        Else
            vTreeNode2.Parent.Nodes.Remove(vTreeNode2)
            vTreeNode1.Parent.Nodes.Insert(vTreeNode1.Index, wNode)
            If wExpanded = True Then
                wNode.Expand()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the path from node Names, root first, with each Name prefixed by a backslash.
    ''' Example: root "A" with child "B" gives "\A\B", and Nothing gives an empty path. Changing the
    ''' display Text therefore never changes a path.
    ''' </summary>
    Public Function GetFullPathOfKey(ByVal vNode As TreeNode) As String
        If vNode Is Nothing Then
            Return ""
        Else
            With vNode
                If .Parent Is Nothing Then
                    Return "\" & .Name
                Else
                    Return GetFullPathOfKey(.Parent) & "\" & .Name
                End If
            End With
        End If
    End Function
    ''' <summary>
    ''' Splits on backslashes and walks down from the root collection, one key per segment, skipping
    ''' empty segments. A path with no non-empty segment returns Nothing.
    ''' </summary>
    Public Function GetNodeFromPath(ByVal vPath As String) As Windows.Forms.TreeNode
        Dim wSplit As New SplitClass
        Dim wNode As Windows.Forms.TreeNode = Nothing
        wSplit.SplitD(vPath, "\")
        With wSplit.Data
            SyncLock .Key.SyncRoot
                For Each wKey As String In .Key
                    If .DataValue(wKey).Length <> 0 Then
                        If wNode Is Nothing Then
                            wNode = mTreeView.Nodes.Item(.DataValue(wKey))
                        Else
                            wNode = wNode.Nodes.Item(.DataValue(wKey))
                        End If
                    End If
                Next wKey
            End SyncLock
        End With
        Return wNode
    End Function
    ''' <summary>
    ''' Adds a clone of vCopyTree as the last child of vTo and copies its settings thread under
    ''' vTo's thread with the new Name. Both the source thread name and the source Text go through a
    ''' pattern whose group captures the leading non-digit run, such as "Item" in "Item12", before
    ''' numbering. A saver bound to this tree is then run with the settings.
    ''' </summary>
    Public Function CopyNode(ByVal vCopyTree As TreeNode, ByVal vTo As TreeNode, ByVal vSetting As DataClass, Optional ByVal vMustNo As Boolean = True) As TreeNode
        Dim wNode As TreeNode = vCopyTree.Clone
        Dim wBaseName As String = CommonLibClass.GetStringWithRegEx(vCopyTree.Text, "(^[^0-9]+).*?", RegexOptions.None)
        Dim wName As String = GetUniqueNameOfNo(vTo.Nodes, CommonLibClass.GetStringWithRegEx(vSetting.ThreadOfPath(GetFullPathOfKey(vCopyTree)).Name, "(^[^0-9]+).*?", RegexOptions.None))
        wNode.Name = wName
        wNode.Text = GetUniqueTextOfNo(vTo.Nodes, wBaseName, vMustNo)
        vTo.Nodes.Add(wNode)
        With vSetting
            .ThreadOfPath(GetFullPathOfKey(vTo)).SetThread(wName, .ThreadOfPath(GetFullPathOfKey(vCopyTree)).Clone(False, Nothing))
        End With
        Dim wTreeA As New TreeViewSaveLoadClass(mTreeView)
        wTreeA.TreeData = vSetting
        wTreeA.Save(Nothing)
        Return wNode
    End Function
    ''' <summary>
    ''' Like CopyNode but inserts at vIndex. The Text is made unique among the children of vTo's
    ''' level-1 ancestor, while the Name is made unique among vTo's children. In vTo's thread,
    ''' InsertThread is called at vIndex + 1 with the new name before SetThread stores the clone.
    ''' </summary>
    Public Function CopyInsertNode(ByVal vCopyTree As TreeNode, ByVal vTo As TreeNode, ByVal vIndex As Integer, ByVal vSetting As DataClass, Optional ByVal vMustNo As Boolean = True) As TreeNode
        Dim wNode As TreeNode = vCopyTree.Clone
        Dim wBaseName As String = CommonLibClass.GetStringWithRegEx(vCopyTree.Text, "(^[^0-9]+).*?", RegexOptions.None)
        Dim wName As String = GetUniqueNameOfNo(vTo.Nodes, CommonLibClass.GetStringWithRegEx(vSetting.ThreadOfPath(GetFullPathOfKey(vCopyTree)).Name, "(^[^0-9]+).*?", RegexOptions.None))
        wNode.Name = wName
        wNode.Text = GetUniqueTextOfNo(GetNode(vTo, 1).Nodes, wBaseName, vMustNo)
        vTo.Nodes.Insert(vIndex, wNode)
        vSetting.ThreadOfPath(GetFullPathOfKey(vTo)).InsertThread(vIndex + 1, wName)
        With vSetting
            .ThreadOfPath(GetFullPathOfKey(vTo)).SetThread(wName, .ThreadOfPath(GetFullPathOfKey(vCopyTree)).Clone(False, Nothing))
        End With
        Dim wTreeA As New TreeViewSaveLoadClass(mTreeView)
        wTreeA.TreeData = vSetting
        wTreeA.Save(Nothing)
        Return wNode
    End Function
    ''' <summary>
    ''' Joins thread names from the top thread down with backslashes. Unlike GetFullPathOfKey, it
    ''' adds no separator in front of the first name. Example: C under B under A gives "A\B\C".
    ''' </summary>
    Public Function GetTreeNodeFullPathFromThread(ByVal vThread As DataClass) As String
        Dim wResult As String = ""
        wResult = vThread.Name
        If vThread.Parent IsNot Nothing Then
            wResult = GetTreeNodeFullPathFromThread(vThread.Parent) & "\" & wResult
        End If
        Return wResult
    End Function
    ''' <summary>
    ''' Parses vString into a fresh saver's TreeData and builds nodes at vTreeNode in Insert or Add
    ''' mode. It then places the first parsed thread into the settings to match. In insert mode it
    ''' goes into the parent thread at the position of vTreeNode's own thread; otherwise it becomes
    ''' a child of vTreeNode's thread.
    ''' </summary>
    Public Sub LoadTreeAndPanelFromString(ByVal vString As String, ByVal vTreeNode As TreeNode, ByVal vSetting As DataClass, Optional ByVal vInsertFlag As Boolean = False)
        Dim wTreeA As New TreeViewSaveLoadClass(mTreeView)
        Dim wSaveLoadA As New DataSaveLoadClass
        wSaveLoadA.LoadString(wTreeA.TreeData, vString, "")
        If vInsertFlag = True Then
            wTreeA.Load(vTreeNode, TreeViewSaveLoadClass.eCreateMode.Insert)
        Else
            wTreeA.Load(vTreeNode, TreeViewSaveLoadClass.eCreateMode.Add)
        End If
        wTreeA.LoadSelectedNode()
        With vSetting.ThreadOfPath(GetFullPathOfKey(vTreeNode))
            If vInsertFlag = True Then
                .Parent.InsertThread(.Parent.DataNo(.Name), wTreeA.TreeData.ThreadOfNumber(1).Name)
                .Parent.SetThread(wTreeA.TreeData.ThreadOfNumber(1).Name, wTreeA.TreeData.ThreadOfNumber(1))
            Else
                .SetThread(wTreeA.TreeData.ThreadOfNumber(1).Name, wTreeA.TreeData.ThreadOfNumber(1))
            End If
        End With
    End Sub
    ''' <summary>
    ''' Same as LoadTreeAndPanelFromString, but takes built data, such as the result of
    ''' SaveTreeAndPanelToData, instead of parsing a string.
    ''' </summary>
    Public Sub LoadTreeAndPanelFromData(ByVal vData As DataClass, ByVal vTreeNode As TreeNode, ByVal vSetting As DataClass, Optional ByVal vInsertFlag As Boolean = False)
        Dim wTreeA As New TreeViewSaveLoadClass(mTreeView)
        Dim wSaveLoadA As New DataSaveLoadClass
        wTreeA.TreeData = vData
        If vInsertFlag = True Then
            wTreeA.Load(vTreeNode, TreeViewSaveLoadClass.eCreateMode.Insert)
        Else
            wTreeA.Load(vTreeNode, TreeViewSaveLoadClass.eCreateMode.Add)
        End If
        wTreeA.LoadSelectedNode()
        With vSetting.ThreadOfPath(GetFullPathOfKey(vTreeNode))
            If vInsertFlag = True Then
                .Parent.InsertThread(.Parent.DataNo(.Name), wTreeA.TreeData.ThreadOfNumber(1).Name)
                .Parent.SetThread(wTreeA.TreeData.ThreadOfNumber(1).Name, wTreeA.TreeData.ThreadOfNumber(1))
            Else
                .SetThread(wTreeA.TreeData.ThreadOfNumber(1).Name, wTreeA.TreeData.ThreadOfNumber(1))
            End If
        End With
    End Sub
    ''' <summary>
    ''' Clones vTreeNode's settings thread with Clone(True, …), applies ReStructure(1), lets the
    ''' saver write vTreeNode's tree data into it, and serializes it with GetSaveString.
    ''' </summary>
    Public Function SaveTreeAndPanelToString(ByVal vTreeNode As TreeNode, ByVal vSetting As DataClass) As String
        Dim wTreeA As New TreeViewSaveLoadClass(mTreeView)
        Dim wSaveLoadA As New DataSaveLoadClass
        Dim wData As New DataClass
        wData = vSetting.ThreadOfPath(GetFullPathOfKey(vTreeNode)).Clone(True, Nothing)
        wData.ReStructure(1)
        wTreeA.TreeData = wData
        wTreeA.Save(vTreeNode)
        Return wSaveLoadA.GetSaveString(wData, "")
    End Function
    ''' <summary>
    ''' Same steps as SaveTreeAndPanelToString, but returns the DataClass itself.
    ''' </summary>
    Public Function SaveTreeAndPanelToData(ByVal vTreeNode As TreeNode, ByVal vSetting As DataClass) As DataClass
        Dim wTreeA As New TreeViewSaveLoadClass(mTreeView)
        Dim wSaveLoadA As New DataSaveLoadClass
        Dim wData As New DataClass
        wData = vSetting.ThreadOfPath(GetFullPathOfKey(vTreeNode)).Clone(True, Nothing)
        wData.ReStructure(1)
        wTreeA.TreeData = wData
        wTreeA.Save(vTreeNode)
        Return wData
    End Function
    ''' <summary>
    ''' Copies into a new DataClass only the direct child threads whose ThreadType entry equals
    ''' "Node", each under its own name. The saver then runs SaveWithOutTarget on that data.
    ''' </summary>
    Public Function SaveTreeAndPanelToDataWithOutTarget(ByVal vTreeNode As TreeNode, ByVal vSetting As DataClass) As DataClass
        Dim wTreeA As New TreeViewSaveLoadClass(mTreeView)
        Dim wSaveLoadA As New DataSaveLoadClass
        Dim wData As New DataClass
        With vSetting.ThreadOfPath(GetFullPathOfKey(vTreeNode))
            For Each wKey As String In .Key
                ' AndAlso short-circuits, so Thread(wKey) is read only for Thread entries, and
                ' DataValue only when ThreadType exists.
                If .DataType(wKey) = DataClass.eDataType.Thread AndAlso .Thread(wKey).Exists("ThreadType") = True AndAlso .Thread(wKey).DataValue("ThreadType") = "Node" Then
                    wData.SetThread(.Thread(wKey).Name, .Thread(wKey).Clone(False, Nothing))
                End If
            Next wKey
        End With
        wData.ReStructure(1)
        wTreeA.TreeData = wData
        wTreeA.SaveWithOutTarget(vTreeNode)
        Return wData
    End Function
    ''' <summary>
    ''' Tests descendants at any depth by climbing childNode's ancestors. Example: for A &gt; B &gt;
    ''' C, IsChildNode(A, C) is True, IsChildNode(C, A) is False, and a node is never its own child.
    ''' </summary>
    Public Shared Function IsChildNode(ByVal parentNode As TreeNode, ByVal childNode As TreeNode) As Boolean
        If childNode.Parent Is parentNode Then
            Return True
        ElseIf childNode.Parent Is Nothing Then
            Return False
        Else
            Return IsChildNode(parentNode, childNode.Parent)
        End If
    End Function
    ''' <summary>
    ''' Both paths are computed first, because GetFullPathOfKey reads the current tree position. The
    ''' source thread is cloned, cleared and removed before the destination is checked. So when the
    ''' node stays under the same parent, its old name is gone and is kept; a clash under a new
    ''' parent gets a numbered name based on the tree children.
    ''' </summary>
    Public Function MoveNodeAndPanel(
                ByVal vToTreeNode As TreeNode,
                ByVal vNodeLocation As eNodeLocation,
                ByVal vFromTreeNode As TreeNode,
                ByVal vSetting As DataClass) _
        As TreeNode

        Dim wToTreeKey As String
        Dim wFromTreeKey As String
        Dim wThread As DataClass
        Dim wToName As String
        wFromTreeKey = GetFullPathOfKey(vFromTreeNode)
        wToTreeKey = GetFullPathOfKey(vToTreeNode)
        With vSetting
            wThread = .ThreadOfPath(wFromTreeKey).Clone(False, Nothing)
            .ThreadOfPath(wFromTreeKey).Clear()
            .RemoveDataOfPath(wFromTreeKey)
            If vNodeLocation = eNodeLocation.Front Then
                With vSetting
                    If .ThreadOfPath(wToTreeKey).Parent.Exists(wThread.Name) = True Then
                        wToName = GetUniqueNameOfNo(vToTreeNode.Parent.Nodes, CommonLibClass.GetStringWithRegEx(wThread.Name, "(^[^0-9]+).*?", RegexOptions.None))
                    Else
                        wToName = wThread.Name
                    End If
                    ' The insert position is the destination's own position in its parent thread,
                    ' which mirrors MoveNode inserting the tree node before the destination.
                    .ThreadOfPath(wToTreeKey).Parent.InsertThread(.DataNoOfPath(wToTreeKey), wToName)
                    .ThreadOfPath(wToTreeKey).Parent.SetThread(wToName, wThread)
                End With
            Else
                With vSetting
                    If vSetting.ThreadOfPath(wToTreeKey).Exists(wThread.Name) = True Then
                        wToName = GetUniqueNameOfNo(vToTreeNode.Nodes, CommonLibClass.GetStringWithRegEx(wThread.Name, "(^[^0-9]+).*?", RegexOptions.None))
                    Else
                        wToName = wThread.Name
                    End If
                    .ThreadOfPath(wToTreeKey).SetThread(wToName, wThread)
                End With
            End If
        End With
        ' The chosen thread name is passed on as the node key, so tree paths and settings paths
        ' stay in step.
        Return MoveNode(vToTreeNode, vNodeLocation, wToName, vFromTreeNode, vSetting)
    End Function
    ''' <summary>
    ''' Clones vFromTreeNode, removes the original and places the clone. A node staying under its
    ''' parent keeps its Name and Text. Otherwise it takes vToTreeNodeKey, and its Text is made
    ''' unique in the destination, kept plain if free because vMustNo is False.
    ''' </summary>
    Public Function MoveNode(ByVal vToTreeNode As TreeNode,
                               ByVal vNodeLocation As eNodeLocation,
                               ByVal vToTreeNodeKey As String,
                               ByVal vFromTreeNode As TreeNode,
                               ByVal vSetting As DataClass) As TreeNode
        Dim wExpanded As Boolean = vFromTreeNode.IsExpanded
        Dim wTo As TreeNodeCollection
        Dim wSameFlag As Boolean
        ' And binds tighter than Or, so this reads as Front with the same parent, or Inner with
        ' the target being the current parent. Both sides of And and Or are always evaluated.
        If vNodeLocation = eNodeLocation.Front And vToTreeNode.Parent Is vFromTreeNode.Parent Or
           vNodeLocation = eNodeLocation.Inner And vToTreeNode Is vFromTreeNode.Parent Then
            wSameFlag = True
        Else
            wSameFlag = False
        End If
        Dim wNew As TreeNode = vFromTreeNode.Clone
        ' The original is removed before vToTreeNode.Index is read below. Example: with siblings
        ' A, B, C, moving C Front of A gives C, A, B, and moving A Front of C drops C to index 1
        ' and gives B, A, C.
        GetNodes(vFromTreeNode).Remove(vFromTreeNode)
        If vNodeLocation = eNodeLocation.Front Then
            wTo = GetNodes(vToTreeNode)
        Else
            wTo = vToTreeNode.Nodes
        End If
        If wSameFlag = False Then
            ''新しい名前で
            With vFromTreeNode
                Dim wBaseName As String = CommonLibClass.GetStringWithRegEx(.Text, "(^[^0-9]+).*?", RegexOptions.None)
                wNew.Name = vToTreeNodeKey
                wNew.Text = GetUniqueTextOfNo(wTo, wBaseName, False)
            End With
        End If
        If vNodeLocation = eNodeLocation.Front Then
            wTo.Insert(vToTreeNode.Index, wNew)
        Else
            wTo.Add(wNew)
        End If
        If wExpanded = True Then
            wNew.Expand()
        End If
        Return wNew
    End Function
#Region "-----イベント-----"
    ''' <summary>
    ''' These two events are re-raised unchanged from the saver, so callers can subscribe here
    ''' without reaching into Ctrl.
    ''' </summary>
    Public Event eCustomLoad(ByVal vCtrlSaveLoad As CtrlSaveLoadClass, ByVal vData As DataClass, ByVal vGroupName As String, ByVal vContainer As Control.ControlCollection)
    Public Event eCustomSave(ByVal vCtrlSaveLoad As CtrlSaveLoadClass, ByVal vData As DataClass, ByVal vGroupName As String, ByVal vContainer As Control.ControlCollection)
    ''' <summary>
    ''' Raised with the node's type after the panel is shown and before its values are loaded.
    ''' </summary>
    Public Event eInitializePanel(ByVal vName As String, ByVal vNode As TreeNode)
    Public Event eLoadAfter(ByVal vName As String, ByVal vNode As TreeNode)
    Public Event eComparePanel(ByVal vBeforeData As DataClass, ByVal vAfterData As DataClass)
    Private Sub mCtrl_eCustomLoad(ByVal vCtrlSaveLoad As CtrlSaveLoadClass, ByVal vData As DataClass, ByVal vGroupName As String, ByVal vContainer As Control.ControlCollection) Handles mCtrl.eCustomLoad
        RaiseEvent eCustomLoad(vCtrlSaveLoad, vData, vGroupName, vContainer)
    End Sub
    Private Sub mCtrl_eCustomSave(ByVal vCtrlSaveLoad As CtrlSaveLoadClass, ByVal vData As DataClass, ByVal vGroupName As String, ByVal vContainer As Control.ControlCollection) Handles mCtrl.eCustomSave
        RaiseEvent eCustomSave(vCtrlSaveLoad, vData, vGroupName, vContainer)
    End Sub
#End Region
    ''' <summary>
    ''' A worker thread marshals SetFocus back with Form.Invoke, so the focus change runs once the
    ''' UI thread returns to its message loop, after the current event handler has finished.
    ''' </summary>
    Public Sub ErrorFocus()
        Dim thr As New System.Threading.Thread(AddressOf ErrorFocusSub)
        thr.Start()
    End Sub
    ''' <summary>
    ''' Clearing the stored control at the end means each ErrorFocus call acts only once.
    ''' </summary>
    Private Sub SetFocus()
        If mControlOfError IsNot Nothing Then
            mControlOfError.Focus()
            If TypeOf (mControlOfError) Is TextBox Then
                CType(mControlOfError, TextBox).SelectAll()
            End If
        End If
        mControlOfError = Nothing
    End Sub
    Public Delegate Sub SetFocusDelegate() '引数に合わせてデリゲートを宣言。デリゲート名は任意です。
    ''' <summary>
    ''' Invoke blocks this worker until SetFocus has run on the form's thread, and then the worker
    ''' ends.
    ''' </summary>
    Private Sub ErrorFocusSub()
        mForm.Invoke(New SetFocusDelegate(AddressOf SetFocus)) '遅延呼び出し
    End Sub
    ''' <summary>
    ''' Each selected row is removed and reinserted one position higher. Selected rows already at
    ''' the top are left in place. Focus goes back to the list so the selection stays visible.
    ''' </summary>
    Public Sub ListViewItemUp(ByVal vListView As ListView)
        Dim wNo As Integer
        ' Rows up to wTop cannot move, and each selected row found there pushes wTop down by one.
        ' Example: with rows 0 to 4 and 0, 1 and 3 selected, row 0 sets wTop to 1, row 1 sets it
        ' to 2, and row 3 moves to 2.
        Dim wTop As Integer = 0
        With vListView
            For Each wListViewItemA As ListViewItem In .SelectedItems

                With wListViewItemA
                    If .Index > wTop Then
                        wNo = .Index
                        .Remove()
                        '選択された項目より上にあるリストを削除し、１つ上に新しいリストを追加する
                        vListView.Items.Insert(wNo - 1, wListViewItemA)
                    Else
                        wTop = .Index + 1
                    End If
                End With
            Next wListViewItemA
            .Focus()
        End With
    End Sub
    ''' <summary>
    ''' Each selected row is removed and reinserted one position lower. Selected rows already at
    ''' the bottom are left in place.
    ''' </summary>
    Public Sub ListViewItemDown(ByVal vListView As ListView)
        Dim wNo As Integer
        ' Mirror of wTop, and the selection is walked in reverse so rows nearer the bottom are
        ' handled first. Example: with five rows and the selection listed as 1, 3, 4, row 4 sets
        ' wBottom to 3, row 3 sets it to 2, and row 1 moves to 2.
        Dim wBottom As Integer = vListView.Items.Count - 1
        With vListView
            For Each wListViewItemA As ListViewItem In .SelectedItems.Cast(Of ListViewItem)().Reverse()

                With wListViewItemA
                    If .Index < wBottom Then
                        wNo = .Index
                        .Remove()
                        vListView.Items.Insert(wNo + 1, wListViewItemA)
                    Else
                        wBottom = .Index - 1
                    End If
                End With
            Next wListViewItemA
            .Focus()
        End With
    End Sub
End Class
