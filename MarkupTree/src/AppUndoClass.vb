Imports MarkupTreeLib.BelvoRo.VB

''' <summary>
''' Undo stack of tree edits. Entries are pushed by Add/AddData; the Get functions read the newest
''' entry and Remove drops it after DoUndo has put it back. UpdateFlag tells whether the document
''' was modified since it was loaded or saved.
''' </summary>
Public Class AppUndoClass
    ''' <summary>
    ''' Each entry records one of these kinds. GetBehavior returns None both for an empty stack and
    ''' for an entry pushed with None.
    ''' </summary>
    Public Enum eBehavior
        Add
        Change
        Delete
        DeleteChecked
        Move
        None            ' 空のスタック（DoUndoは何もしない）
    End Enum
    ''' <summary>
    ''' Add always stores None here, and AddData stores None unless the caller passes another value,
    ''' so only callers that pass NextNode or Parent say where a deleted node is read back.
    ''' </summary>
    Public Enum eDeletePosition
        None
        NextNode
        Parent
    End Enum

    '-----------------------------------------------------------------------
    '   [Event] eFirstUpdate    スタックが空の時に最初のエントリが積まれた
    '-----------------------------------------------------------------------
    Public Event eFirstUpdate()

    ''' <summary>
    ''' One pushed edit. Push only appends entries and Remove only drops the newest, so entries are
    ''' never changed after they are pushed.
    ''' </summary>
    Private Class UndoEntry
        Public Behavior As eBehavior
        Public Data As DataClass
        Public Path As String
        Public SelectPath As String
        Public DeletePosition As eDeletePosition
        Public ContinueFlag As Boolean
    End Class

    ''' <summary>
    ''' Holds UndoEntry objects only, so LastEntry can cast each item back without a type check.
    ''' </summary>
    Private mList As New ArrayList          ' 末尾が最新
    ''' <summary>
    ''' Push and a Remove that drops an entry set this to True. Clear and the property setter can
    ''' set it to False.
    ''' </summary>
    Private mUpdateFlag As Boolean

    '-----------------------------------------------------------------------
    '   [Property] UpdateFlag   ドキュメント更新フラグ
    '-----------------------------------------------------------------------
    Public Property UpdateFlag As Boolean
        Get
            Return mUpdateFlag
        End Get
        Set(value As Boolean)
            mUpdateFlag = value
        End Set
    End Property
    '-----------------------------------------------------------------------
    '   [Sub] Add           追加したノードのパスだけを積む
    '       Parameters  vBehavior       種類
    '                   vPath           追加したノードのパス
    '                   vContinueFlag   次のエントリと一緒に戻す
    '-----------------------------------------------------------------------
    Public Sub Add(vBehavior As eBehavior, vPath As String, vContinueFlag As Boolean)
        Dim xEntry As New UndoEntry
        xEntry.Behavior = vBehavior
        xEntry.Path = vPath
        ' An entry from Add carries no Data, so GetData returns Nothing for it, and its select
        ' path reads as "".
        xEntry.SelectPath = ""
        xEntry.DeletePosition = eDeletePosition.None
        xEntry.ContinueFlag = vContinueFlag
        Push(xEntry)
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] AddData       データのスナップショットを積む
    '       Parameters  vBehavior       種類
    '                   vData           戻すデータ
    '                   vPath           DoUndoが働く場所（GetPath）
    '                                   Change: 変更したノードのパス
    '                                   Delete系: 次のノードか親のパス（読み戻し位置）
    '                   vDeletePosition 読み戻し位置が次のノードか親か
    '                   vName           ノード名（読み戻しには使わない）
    '                   vSelectPath     保存したサブツリーのパス（GetSelectPath）
    '                                   DeleteCheckedはここを消してから読み戻す。"\Top"は文書全体
    '                   vContinueFlag   次のエントリと一緒に戻す
    '-----------------------------------------------------------------------
    Public Sub AddData(vBehavior As eBehavior, vData As DataClass, vPath As String, Optional vDeletePosition As eDeletePosition = eDeletePosition.None, Optional vName As String = "", Optional vSelectPath As String = "", Optional vContinueFlag As Boolean = False)
        Dim xEntry As New UndoEntry
        xEntry.Behavior = vBehavior
        xEntry.Data = vData
        xEntry.Path = vPath
        xEntry.SelectPath = vSelectPath
        xEntry.DeletePosition = vDeletePosition
        xEntry.ContinueFlag = vContinueFlag
        Push(xEntry)
    End Sub
    ''' <summary>
    ''' Add and AddData both end here, so every kind of entry marks the document changed and can
    ''' raise eFirstUpdate.
    ''' </summary>
    Private Sub Push(vEntry As UndoEntry)
        ' This is checked before the entry is appended, so the event fires only when the stack
        ' goes from zero entries to one. After Clear, or after Remove empties the stack, the next
        ' push raises it again.
        Dim xFirst As Boolean = (mList.Count = 0)
        mList.Add(vEntry)
        mUpdateFlag = True
        If xFirst Then
            RaiseEvent eFirstUpdate()
        End If
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Clear         全エントリを消す（ファイル読み込み時）
    '-----------------------------------------------------------------------
    Public Sub Clear()
        ' Clear raises no event and resets the flag, so a freshly loaded file counts as unchanged
        ' until the next push.
        mList.Clear()
        mUpdateFlag = False
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Remove        最新のエントリを消す（元に戻した後）
    '-----------------------------------------------------------------------
    Public Sub Remove()
        ' On an empty stack Remove does nothing and leaves UpdateFlag as it was.
        If mList.Count > 0 Then
            mList.RemoveAt(mList.Count - 1)
            ' 元に戻したことでツリーが変わっている
            mUpdateFlag = True
        End If
    End Sub
    ''' <summary>
    ''' Each Get function below relies on this Nothing to return its default instead of throwing on
    ''' an empty stack.
    ''' </summary>
    Private Function LastEntry() As UndoEntry
        If mList.Count = 0 Then
            Return Nothing
        End If
        Return CType(mList(mList.Count - 1), UndoEntry)
    End Function
    '-----------------------------------------------------------------------
    '   最新エントリの内容
    '-----------------------------------------------------------------------
    Public Function GetBehavior() As eBehavior
        ' The getters only read the newest entry. A caller reads its fields first and then calls
        ' Remove; calling Remove first would make the getters return the entry below it.
        If LastEntry() Is Nothing Then Return eBehavior.None
        Return LastEntry.Behavior
    End Function
    Public Function GetPath() As String
        If LastEntry() Is Nothing Then Return ""
        Return LastEntry.Path
    End Function
    Public Function GetSelectPath() As String
        If LastEntry() Is Nothing Then Return ""
        Return LastEntry.SelectPath
    End Function
    Public Function GetData() As DataClass
        If LastEntry() Is Nothing Then Return Nothing
        Return LastEntry.Data
    End Function
    Public Function GetDeletePosition() As eDeletePosition
        If LastEntry() Is Nothing Then Return eDeletePosition.None
        Return LastEntry.DeletePosition
    End Function
    ''' <summary>
    ''' Returns False on an empty stack, so a caller that keeps undoing while this flag is True
    ''' stops when the stack runs out.
    ''' </summary>
    Public Function GetContinueFlag() As Boolean
        If LastEntry() Is Nothing Then Return False
        Return LastEntry.ContinueFlag
    End Function

End Class
