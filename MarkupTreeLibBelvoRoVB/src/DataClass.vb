''' <summary>
''' Ordered tree of keyed entries. An entry is a value (read back as String), an object
''' reference, or a child DataClass ("thread"). An empty key means the next free number
''' ("1", "2", ...). Paths are keys joined by "\", relative to this thread; empty segments are
''' skipped, so "\Top\Key1", "Top\Key1\" and "\\Top\Key1" are the same path.
''' </summary>
Public Class DataClass

    Public Enum eDataType
        Thread
        Value
        Reference
    End Enum
    Public Enum eKeyType
        Name
    End Enum
    Public Enum eSortOrder
        Ascending
    End Enum
    Public Enum eItemType
        Key
        Value
    End Enum
    Public Enum eValueType
        [String]
        Numeric
    End Enum

    Private Class EntryClass
        Public DataType As eDataType
        Public Value As Object
        Public Sub New(vDataType As eDataType, vValue As Object)
            DataType = vDataType
            Value = vValue
        End Sub
    End Class

    Private mKeys As New List(Of String)
    Private mEntries As New Dictionary(Of String, EntryClass)(StringComparer.Ordinal)
    Private mName As String = ""
    Private mParent As DataClass = Nothing
    Private mLevelNo As Integer = 1
    ''' <summary>
    ''' Index name → DataClass whose reference "CurrentRef" is this thread's index node.
    ''' </summary>
    Private mIndex As Hashtable = Nothing
    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Default Public ReadOnly Property Item(vKey As String) As DataClass
        Get
            Return Thread(vKey)
        End Get
    End Property
    Public ReadOnly Property Count As Integer
        Get
            Return mKeys.Count
        End Get
    End Property
    ''' <summary>
    ''' A copy of the keys in order, so entries may be removed while looping over it.
    ''' </summary>
    Public ReadOnly Property Key As ArrayList
        Get
            Return New ArrayList(mKeys)
        End Get
    End Property
    ''' <summary>
    ''' Own key in the parent; "" for a root.
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            Return mName
        End Get
    End Property
    Public ReadOnly Property Parent As DataClass
        Get
            Return mParent
        End Get
    End Property
    ''' <summary>
    ''' Depth, root = 1. A clone keeps the levels of its source until ReStructure.
    ''' </summary>
    Public ReadOnly Property LevelNo As Integer
        Get
            Return mLevelNo
        End Get
    End Property
    '-----------------------------------------------------------------------
    '   [Sub] AddData       値を格納（既存のキーは同じ位置で上書き）
    '-----------------------------------------------------------------------
    Public Sub AddData(vValue As Object, Optional vKey As String = "")
        SetEntry(vKey, eDataType.Value, vValue)
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] AddReference  オブジェクト参照を格納
    '-----------------------------------------------------------------------
    Public Sub AddReference(vObject As Object, Optional vKey As String = "")
        SetEntry(vKey, eDataType.Reference, vObject)
    End Sub
    '-----------------------------------------------------------------------
    '   [Function] CreateThread     子スレッドを取得、無ければ作成
    '-----------------------------------------------------------------------
    Public Function CreateThread(Optional vKey As String = "") As DataClass
        If vKey <> "" AndAlso mEntries.ContainsKey(vKey) AndAlso mEntries(vKey).DataType = eDataType.Thread Then
            Return mEntries(vKey).Value
        End If
        Dim wKey As String = vKey
        If wKey = "" Then wKey = NewKey()
        Dim wThread As DataClass = NewChild(wKey)
        SetEntry(wKey, eDataType.Thread, wThread)
        Return wThread
    End Function
    ''' <summary>
    ''' Each segment is a key (node Name); missing threads are created on the way.
    ''' </summary>
    Public Function CreateThreadOfPath(vPath As String, Optional vKeyType As eKeyType = eKeyType.Name) As DataClass
        Dim wThread As DataClass = Me
        For Each wKey As String In SplitPath(vPath)
            wThread = wThread.CreateThread(wKey)
        Next
        Return wThread
    End Function
    ''' <summary>
    ''' Inserts a new child thread at the 1-based position vIndex. An existing key is returned
    ''' where it is.
    ''' </summary>
    Public Function InsertThread(vIndex As Integer, vKey As String) As DataClass
        If vKey <> "" AndAlso mEntries.ContainsKey(vKey) Then
            Return CreateThread(vKey)
        End If
        Dim wKey As String = vKey
        If wKey = "" Then wKey = NewKey()
        Dim wThread As DataClass = NewChild(wKey)
        mKeys.Insert(vIndex - 1, wKey)
        mEntries.Add(wKey, New EntryClass(eDataType.Thread, wThread))
        Return wThread
    End Function
    ''' <summary>
    ''' Attaches vThread under vKey; an existing entry is replaced in place. The thread takes
    ''' vKey as its Name and this thread as its Parent, and its levels follow.
    ''' </summary>
    Public Sub SetThread(vKey As String, vThread As DataClass)
        Dim wKey As String = vKey
        If wKey = "" Then wKey = NewKey()
        vThread.mParent = Me
        vThread.mName = wKey
        vThread.ReStructure(mLevelNo + 1)
        SetEntry(wKey, eDataType.Thread, vThread)
    End Sub
    '-----------------------------------------------------------------------
    '   参照
    '-----------------------------------------------------------------------
    Public Function Exists(vKey As String) As Boolean
        Return mEntries.ContainsKey(vKey)
    End Function
    Public Function ExistsOfPath(vPath As String) As Boolean
        Return ThreadOfPath(vPath) IsNot Nothing
    End Function
    Public Function DataType(vKey As String) As eDataType
        Return mEntries(vKey).DataType
    End Function
    ''' <summary>
    ''' The value as String; "" when the key is missing or holds no value.
    ''' </summary>
    Public Function DataValue(vKey As String) As String
        If mEntries.ContainsKey(vKey) = False Then Return ""
        With mEntries(vKey)
            If .DataType <> eDataType.Value OrElse .Value Is Nothing Then Return ""
            Return CStr(.Value)
        End With
    End Function
    Public Function DataReference(vKey As String) As Object
        If mEntries.ContainsKey(vKey) = False Then Return Nothing
        With mEntries(vKey)
            If .DataType <> eDataType.Reference Then Return Nothing
            Return .Value
        End With
    End Function
    Public Function DataReferenceOfNumber(vNo As Integer) As Object
        Return DataReference(mKeys(vNo - 1))
    End Function
    ''' <summary>
    ''' Nothing when the key is missing or is not a thread.
    ''' </summary>
    Public Function Thread(vKey As String) As DataClass
        If mEntries.ContainsKey(vKey) = False Then Return Nothing
        With mEntries(vKey)
            If .DataType <> eDataType.Thread Then Return Nothing
            Return .Value
        End With
    End Function
    Public Function ThreadOfNumber(vNo As Integer) As DataClass
        Return Thread(mKeys(vNo - 1))
    End Function
    ''' <summary>
    ''' Nothing when any segment is missing; a path with no segment is this thread itself (the
    ''' path of no node, under which a whole Top is put back).
    ''' </summary>
    Public Function ThreadOfPath(vPath As String) As DataClass
        Dim wKeys As List(Of String) = SplitPath(vPath)
        If wKeys.Count = 0 Then Return Me
        Dim wThread As DataClass = Me
        For Each wKey As String In wKeys
            wThread = wThread.Thread(wKey)
            If wThread Is Nothing Then Return Nothing
        Next
        Return wThread
    End Function
    ''' <summary>
    ''' 1-based position of vKey; 0 when missing.
    ''' </summary>
    Public Function DataNo(vKey As String) As Integer
        Return mKeys.IndexOf(vKey) + 1
    End Function
    ''' <summary>
    ''' 1-based position of the thread at vPath within its parent; 0 when missing.
    ''' </summary>
    Public Function DataNoOfPath(vPath As String) As Integer
        Dim wParent As DataClass = ParentOfPath(vPath)
        If wParent Is Nothing Then Return 0
        Return wParent.DataNo(LastOfPath(vPath))
    End Function
    ''' <summary>
    ''' Values only, in key order, joined by vSeparator (a space by default: the library's tag
    ''' list is joined so and split again on whitespace).
    ''' </summary>
    Public Function GetAllDataValue(Optional vSeparator As String = " ") As String
        Dim wValues As New List(Of String)
        For Each wKey As String In mKeys
            If mEntries(wKey).DataType = eDataType.Value Then
                wValues.Add(DataValue(wKey))
            End If
        Next
        Return String.Join(vSeparator, wValues)
    End Function
    ''' <summary>
    ''' Key path from the root, e.g. "\Top\Key1" (the root's own name is not part of it), so it
    ''' matches TreeAndPanelContorlClass.GetFullPathOfKey. vRoot is put in front.
    ''' </summary>
    Public Function GetPathOfKey(Optional vRoot As String = "") As String
        If mParent Is Nothing Then Return vRoot
        Return mParent.GetPathOfKey(vRoot) & "\" & mName
    End Function
    Public Function GetPath() As String
        Return GetPathOfKey("")
    End Function
    '-----------------------------------------------------------------------
    '   削除
    '-----------------------------------------------------------------------
    Public Sub RemoveData(vKey As String)
        If mEntries.ContainsKey(vKey) = False Then Exit Sub
        If mEntries(vKey).DataType = eDataType.Thread Then
            CType(mEntries(vKey).Value, DataClass).DropAllIndex()
        End If
        mKeys.Remove(vKey)
        mEntries.Remove(vKey)
    End Sub
    Public Sub RemoveDataOfNumber(vNo As Integer)
        RemoveData(mKeys(vNo - 1))
    End Sub
    Public Sub RemoveDataOfPath(vPath As String)
        Dim wParent As DataClass = ParentOfPath(vPath)
        If wParent Is Nothing Then Exit Sub
        wParent.RemoveData(LastOfPath(vPath))
    End Sub
    ''' <summary>
    ''' Removes every entry of this thread. Child threads are only detached, not emptied.
    ''' </summary>
    Public Sub Clear()
        For Each wEntry As EntryClass In mEntries.Values
            If wEntry.DataType = eDataType.Thread Then
                CType(wEntry.Value, DataClass).DropAllIndex()
            End If
        Next
        mKeys.Clear()
        mEntries.Clear()
    End Sub
    '-----------------------------------------------------------------------
    '   並べ替え
    '-----------------------------------------------------------------------
    ''' <summary>
    ''' Swaps the positions of two entries.
    ''' </summary>
    Public Sub SwapData(vKey1 As String, vKey2 As String)
        Dim wNo1 As Integer = mKeys.IndexOf(vKey1)
        Dim wNo2 As Integer = mKeys.IndexOf(vKey2)
        mKeys(wNo1) = vKey2
        mKeys(wNo2) = vKey1
    End Sub
    ''' <summary>
    ''' Stable sort of the entries by key, or by value (a thread sorts by its first value).
    ''' Numeric compares Val() of the text, so key "10" comes after "9".
    ''' </summary>
    Public Sub Sort(Optional vSortOrder As eSortOrder = eSortOrder.Ascending,
                    Optional vItemType As eItemType = eItemType.Key,
                    Optional vValueType As eValueType = eValueType.Numeric)
        Dim wText As New List(Of String)
        For Each wKey As String In mKeys
            If vItemType = eItemType.Key Then
                wText.Add(wKey)
            Else
                wText.Add(SortValue(wKey))
            End If
        Next
        ' 各項目を、それより大きい最初の項目の前に入れる (同じ値は元の順のまま)
        Dim wOrder As New List(Of Integer)
        For wNo As Integer = 0 To mKeys.Count - 1
            Dim wAt As Integer = 0
            For Each wDone As Integer In wOrder
                Dim wResult As Integer
                If vValueType = eValueType.Numeric Then
                    wResult = Val(wText(wDone)).CompareTo(Val(wText(wNo)))
                Else
                    wResult = String.Compare(wText(wDone), wText(wNo), StringComparison.CurrentCulture)
                End If
                If wResult > 0 Then Exit For
                wAt += 1
            Next
            wOrder.Insert(wAt, wNo)
        Next
        Dim wKeys As New List(Of String)
        For Each wNo As Integer In wOrder
            wKeys.Add(mKeys(wNo))
        Next
        mKeys = wKeys
    End Sub
    '-----------------------------------------------------------------------
    '   複製
    '-----------------------------------------------------------------------
    ''' <summary>
    ''' Deep copy of values and threads; references are shared, indexes are not copied.
    ''' vFlag False: the copy is this thread itself (Name kept, Parent = vParent).
    ''' vFlag True: a new root holding the copy as its only child under this Name, the shape
    ''' TreeViewSaveLoadClass and ThreadOfNumber(1) expect for a saved subtree.
    ''' Levels are copied as they are; call ReStructure to re-base them.
    ''' </summary>
    Public Function Clone(Optional vFlag As Boolean = False, Optional vParent As DataClass = Nothing) As DataClass
        If vFlag = True Then
            Dim wTop As New DataClass
            wTop.mParent = vParent
            wTop.mLevelNo = mLevelNo - 1
            Dim wChild As DataClass = Clone(False, wTop)
            wTop.mKeys.Add(mName)
            wTop.mEntries.Add(mName, New EntryClass(eDataType.Thread, wChild))
            Return wTop
        End If
        Dim wCopy As New DataClass
        wCopy.mName = mName
        wCopy.mParent = vParent
        wCopy.mLevelNo = mLevelNo
        For Each wKey As String In mKeys
            With mEntries(wKey)
                If .DataType = eDataType.Thread Then
                    wCopy.mKeys.Add(wKey)
                    wCopy.mEntries.Add(wKey, New EntryClass(eDataType.Thread, CType(.Value, DataClass).Clone(False, wCopy)))
                Else
                    wCopy.mKeys.Add(wKey)
                    wCopy.mEntries.Add(wKey, New EntryClass(.DataType, .Value))
                End If
            End With
        Next
        Return wCopy
    End Function
    ''' <summary>
    ''' Sets this thread's level to vLevel (0 = from the parent, 1 for a root) and renumbers
    ''' the threads below; their Parent and Name are set from the entries holding them.
    ''' </summary>
    Public Sub ReStructure(Optional vLevel As Integer = 0)
        If vLevel = 0 Then
            If mParent Is Nothing Then
                vLevel = 1
            Else
                vLevel = mParent.mLevelNo + 1
            End If
        End If
        mLevelNo = vLevel
        For Each wKey As String In mKeys
            If mEntries(wKey).DataType = eDataType.Thread Then
                With CType(mEntries(wKey).Value, DataClass)
                    .mParent = Me
                    .mName = wKey
                    .ReStructure(vLevel + 1)
                End With
            End If
        Next
    End Sub
    '-----------------------------------------------------------------------
    '   インデックス
    '-----------------------------------------------------------------------
    '   An index is a separate tree of index nodes (DataClass). A node holds
    '     "Ref" : references to the data threads registered under its key (numbered)
    '     "Key" : child nodes, one per key registered by the threads below those
    '   A thread's Index(name) holds the reference "CurrentRef" to its own node, so
    '   .Parent.Index(name).DataReference("CurrentRef").Thread("Key").Exists(k) tells whether
    '   a sibling is registered under k. A thread whose parent has no such index starts a new
    '   index tree; index paths (IndexOfPath) are relative to this thread's own node.
    '-----------------------------------------------------------------------
    ''' <summary>
    ''' This thread's index data, or Nothing when it is not registered in vIndexName.
    ''' </summary>
    Public Function Index(vIndexName As String) As DataClass
        If mIndex Is Nothing OrElse mIndex.ContainsKey(vIndexName) = False Then Return Nothing
        Return mIndex(vIndexName)
    End Function
    ''' <summary>
    ''' Registers this thread in vIndexName under vIndexKey, below the parent's node. Already
    ''' registered under another key, it is moved as ChangeIndex does.
    ''' </summary>
    Public Sub AddIndex(vIndexName As String, vIndexKey As String)
        If Index(vIndexName) IsNot Nothing Then
            Dim wOldKey As String = IndexNode(vIndexName).Name
            If wOldKey <> vIndexKey Then ChangeIndex(vIndexName, wOldKey, vIndexKey)
            Exit Sub
        End If
        Dim wNode As DataClass
        If mParent IsNot Nothing AndAlso mParent.Index(vIndexName) IsNot Nothing Then
            wNode = mParent.IndexNode(vIndexName).CreateThread("Key").CreateThread(vIndexKey)
        Else
            wNode = New DataClass
            wNode.mName = vIndexKey
        End If
        wNode.CreateThread("Ref").AddReference(Me)
        Dim wInfo As New DataClass
        wInfo.AddReference(wNode, "CurrentRef")
        If mIndex Is Nothing Then mIndex = New Hashtable
        mIndex(vIndexName) = wInfo
    End Sub
    ''' <summary>
    ''' Moves this thread's registration to vNewKey; the threads registered below it move
    ''' along. The thread's own registration is used, vOldKey is the caller's record of it.
    ''' </summary>
    Public Sub ChangeIndex(vIndexName As String, vOldKey As String, vNewKey As String)
        If Index(vIndexName) Is Nothing Then
            AddIndex(vIndexName, vNewKey)
            Exit Sub
        End If
        Dim wList As New List(Of KeyValuePair(Of DataClass, String))
        CollectIndex(vIndexName, wList)
        wList(0) = New KeyValuePair(Of DataClass, String)(Me, vNewKey)
        RemoveIndex(vIndexName)
        For Each wPair As KeyValuePair(Of DataClass, String) In wList
            wPair.Key.AddIndex(vIndexName, wPair.Value)
        Next
    End Sub
    ''' <summary>
    ''' Drops the registration of this thread and of every thread below it.
    ''' </summary>
    Public Sub RemoveIndex(vIndexName As String)
        For Each wKey As String In mKeys
            If mEntries(wKey).DataType = eDataType.Thread Then
                CType(mEntries(wKey).Value, DataClass).RemoveIndex(vIndexName)
            End If
        Next
        UnregisterIndex(vIndexName)
    End Sub
    ''' <summary>
    ''' The index node reached from this thread's node by the keys of vPath, or Nothing.
    ''' </summary>
    Public Function IndexOfPath(vIndexName As String, vPath As String) As DataClass
        If Index(vIndexName) Is Nothing Then Return Nothing
        Dim wNode As DataClass = IndexNode(vIndexName)
        For Each wKey As String In SplitPath(vPath)
            If wNode.Thread("Key") Is Nothing Then Return Nothing
            wNode = wNode.Thread("Key").Thread(wKey)
            If wNode Is Nothing Then Return Nothing
        Next
        Return wNode
    End Function
    Public Function ExistsOfIndexPath(vIndexName As String, vPath As String) As Boolean
        Return IndexOfPath(vIndexName, vPath) IsNot Nothing
    End Function

    '-----------------------------------------------------------------------
    '   内部処理
    '-----------------------------------------------------------------------
    ''' <summary>
    ''' Count + 1, or the next number not in use.
    ''' </summary>
    Private Function NewKey() As String
        Dim wNo As Integer = mKeys.Count + 1
        Do While mEntries.ContainsKey(CStr(wNo))
            wNo += 1
        Loop
        Return CStr(wNo)
    End Function
    Private Function NewChild(vKey As String) As DataClass
        Dim wThread As New DataClass
        wThread.mParent = Me
        wThread.mName = vKey
        wThread.mLevelNo = mLevelNo + 1
        Return wThread
    End Function
    ''' <summary>
    ''' An existing key keeps its position; a thread it held leaves the indexes.
    ''' </summary>
    Private Sub SetEntry(vKey As String, vDataType As eDataType, vValue As Object)
        Dim wKey As String = vKey
        If wKey = "" Then wKey = NewKey()
        If mEntries.ContainsKey(wKey) Then
            With mEntries(wKey)
                If .DataType = eDataType.Thread AndAlso .Value IsNot vValue Then
                    CType(.Value, DataClass).DropAllIndex()
                End If
            End With
            mEntries(wKey) = New EntryClass(vDataType, vValue)
        Else
            mKeys.Add(wKey)
            mEntries.Add(wKey, New EntryClass(vDataType, vValue))
        End If
    End Sub
    Private Shared Function SplitPath(vPath As String) As List(Of String)
        If vPath Is Nothing Then Return New List(Of String)
        Return vPath.Split(New Char() {"\"c}, StringSplitOptions.RemoveEmptyEntries).ToList()
    End Function
    Private Function ParentOfPath(vPath As String) As DataClass
        Dim wKeys As List(Of String) = SplitPath(vPath)
        If wKeys.Count = 0 Then Return Nothing
        Dim wThread As DataClass = Me
        For wNo As Integer = 0 To wKeys.Count - 2
            wThread = wThread.Thread(wKeys(wNo))
            If wThread Is Nothing Then Return Nothing
        Next
        If wThread.Exists(wKeys(wKeys.Count - 1)) = False Then Return Nothing
        Return wThread
    End Function
    Private Shared Function LastOfPath(vPath As String) As String
        Dim wKeys As List(Of String) = SplitPath(vPath)
        Return wKeys(wKeys.Count - 1)
    End Function
    Private Function SortValue(vKey As String) As String
        With mEntries(vKey)
            If .DataType = eDataType.Value Then Return DataValue(vKey)
            If .DataType = eDataType.Thread Then
                With CType(.Value, DataClass)
                    For Each wKey As String In .mKeys
                        If .mEntries(wKey).DataType = eDataType.Value Then Return .DataValue(wKey)
                    Next
                End With
            End If
        End With
        Return ""
    End Function
    Private Function IndexNode(vIndexName As String) As DataClass
        Return CType(Index(vIndexName).DataReference("CurrentRef"), DataClass)
    End Function
    ''' <summary>
    ''' (thread, key) of every registration in this subtree, parents before children.
    ''' </summary>
    Private Sub CollectIndex(vIndexName As String, vList As List(Of KeyValuePair(Of DataClass, String)))
        If Index(vIndexName) IsNot Nothing Then
            vList.Add(New KeyValuePair(Of DataClass, String)(Me, IndexNode(vIndexName).Name))
        End If
        For Each wKey As String In mKeys
            If mEntries(wKey).DataType = eDataType.Thread Then
                CType(mEntries(wKey).Value, DataClass).CollectIndex(vIndexName, vList)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes this thread's reference from its node; a node left with no reference and no
    ''' child node is taken out of its parent node.
    ''' </summary>
    Private Sub UnregisterIndex(vIndexName As String)
        If Index(vIndexName) Is Nothing Then Exit Sub
        Dim wNode As DataClass = IndexNode(vIndexName)
        With wNode.Thread("Ref")
            For wNo As Integer = .Count To 1 Step -1
                If .DataReferenceOfNumber(wNo) Is Me Then .RemoveDataOfNumber(wNo)
            Next
        End With
        If wNode.Thread("Ref").Count = 0 AndAlso (wNode.Thread("Key") Is Nothing OrElse wNode.Thread("Key").Count = 0) AndAlso wNode.mParent IsNot Nothing Then
            wNode.mParent.RemoveData(wNode.mName)
        End If
        mIndex.Remove(vIndexName)
    End Sub
    ''' <summary>
    ''' Takes a thread that leaves the tree (and everything below it) out of all indexes.
    ''' </summary>
    Private Sub DropAllIndex()
        For Each wKey As String In mKeys
            If mEntries(wKey).DataType = eDataType.Thread Then
                CType(mEntries(wKey).Value, DataClass).DropAllIndex()
            End If
        Next
        If mIndex IsNot Nothing Then
            For Each wIndexName As String In New ArrayList(mIndex.Keys)
                UnregisterIndex(wIndexName)
            Next
        End If
    End Sub
End Class
