' Logs messages to a WinForms ListView, using one row per message or one reused row per key. In
' each row it fills the columns whose header Name matches the message name, a fixed sub-item text
' or a date format. Output picks or creates the row at the top or bottom. SetSubItem then makes
' sure the row has a named sub-item for each column and writes the values. SetSubItem also records
' the first column's name in mSubItem0Name, which the two setters read. Rows beyond OutputMaxLine
' are removed from the far end.
Imports System.Windows.Forms

Public Class ListViewMessage
    Implements MessageBehavior

    Public Enum eListSequence
        Front
        Tail
    End Enum

    Private mListSequence As eListSequence
    Private mListView As ListView
    Private mOutputMaxLine As Integer = 100
    ''' <summary>
    ''' Image key applied to each row written. An empty value leaves the row's image as it is.
    ''' </summary>
    Private mIconName As String
    Private mNameOfMessage As String = "Message"
    Private mSubItemMessage As New Hashtable
    Private mSubItemDateMessage As New Hashtable
    ''' <summary>
    ''' Name of the first column, whose value lives in SubItems(0), the row's own text. Stays empty
    ''' until the first Output.
    ''' </summary>
    Private mSubItem0Name As String
    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public Property Control As ListView
        Get
            Control = mListView
        End Get
        Set(value As ListView)
            mListView = value
        End Set
    End Property
    Public Property OutputMaxLine As Integer
        Get
            OutputMaxLine = mOutputMaxLine
        End Get
        Set(value As Integer)
            mOutputMaxLine = value
        End Set
    End Property
    Public Property IconName As String
        Get
            IconName = mIconName
        End Get
        Set(value As String)
            mIconName = value
        End Set
    End Property
    Public Property NameOfMessage As String
        Get
            NameOfMessage = mNameOfMessage
        End Get
        Set(value As String)
            mNameOfMessage = value
        End Set
    End Property
    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '       Parameters  vListView       対象ListView
    '                   vIconName       アイコン名
    '                   vListSequence   出力順
    '                   vOutputMaxLine  最大行数
    '-----------------------------------------------------------------------
    Public Sub New(ByRef vListView As ListView, Optional vIconName As String = "",
                   Optional vListSequence As eListSequence = eListSequence.Front, Optional vOutputMaxLine As Integer = 100)
        mListView = vListView
        mIconName = vIconName
        mListSequence = vListSequence
        mOutputMaxLine = vOutputMaxLine

    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Output        リストビューに出力
    '       Parameters  vMessage    出力メッセージ
    '-----------------------------------------------------------------------
    Public Sub Output(vMessage As String, Optional vKey As String = "") Implements MessageBehavior.Output
        With mListView.Items
            If mListSequence = eListSequence.Tail Then
                Dim mItem As ListViewItem
                If vKey.Length = 0 Then
                    mItem = .Add("")
                Else
                    ' A known key reuses that row where it stands, so repeated calls with one key
                    ' update a single line instead of adding lines.
                    If .ContainsKey(vKey) = True Then
                        mItem = .Item(vKey)
                    Else
                        mItem = .Add("")
                        mItem.Name = vKey
                    End If
                End If
                SetSubItem(mItem, vMessage)
                ' Trimming runs even when an existing row was updated; Count is then unchanged and
                ' nothing is removed. A limit of -1 turns trimming off.
                If mOutputMaxLine <> -1 AndAlso .Count > mOutputMaxLine Then .RemoveAt(0)
            Else
                Dim mItem As ListViewItem
                If vKey.Length = 0 Then
                    mItem = .Insert(0, "")
                Else
                    If .ContainsKey(vKey) = True Then
                        mItem = .Item(vKey)
                    Else
                        ' This overload creates the row with its Name set to vKey, so ContainsKey
                        ' finds it on the next call.
                        mItem = .Insert(0, vKey, "", "")
                    End If
                End If

                SetSubItem(mItem, vMessage)
                If mOutputMaxLine <> -1 AndAlso .Count > mOutputMaxLine Then .RemoveAt(.Count - 1)
            End If
        End With

    End Sub
    Private Sub SetSubItem(ByRef vListViewItem As ListViewItem, ByRef vMessage As String)
        With vListViewItem
            Dim mCount As Integer = 1
            Dim mDate As Date = Now
            ' Columns are matched by header Name, not by header text. The first column only
            ' records its name, because its cell is the item itself.
            For Each mHeader As ColumnHeader In mListView.Columns
                If mCount = 1 Then
                    mSubItem0Name = mHeader.Name
                Else
                    ' Missing named sub-items are created. A row written before a column existed
                    ' gains that column the next time it is written.
                    If .SubItems.ContainsKey(mHeader.Name) = False Then
                        Dim mSubItem As New ListViewItem.ListViewSubItem
                        mSubItem.Name = mHeader.Name
                        .SubItems.Add(mSubItem)
                    End If
                End If
                mCount += 1
            Next
            ' Column 0 is written through SubItems(0). Example: with columns Time and Message and
            ' NameOfMessage "Message", the text goes into the second cell. A name that matches no
            ' column is not written.
            If mSubItem0Name = mNameOfMessage Then
                .SubItems(0).Text = vMessage
            ElseIf .SubItems.ContainsKey(mNameOfMessage) = True Then
                .SubItems(mNameOfMessage).Text = vMessage
            End If
            For Each mItemName As String In mSubItemMessage.Keys
                If mSubItem0Name = mItemName Then
                    .SubItems(0).Text = mSubItemMessage(mItemName)
                ElseIf .SubItems.ContainsKey(mItemName) = True Then
                    .SubItems(mItemName).Text = mSubItemMessage(mItemName)
                End If
            Next
            ' Each date format is applied to the one timestamp taken above. A name with no
            ' matching column is skipped.
            For Each mItemName As String In mSubItemDateMessage.Keys
                If mSubItem0Name = mItemName Then
                    .SubItems(0).Text = Format(mDate, mSubItemDateMessage(mItemName))
                ElseIf .SubItems.ContainsKey(mItemName) = True Then
                    .SubItems(mItemName).Text = Format(mDate, mSubItemDateMessage(mItemName))
                End If
            Next
            If mIconName.Length > 0 Then .ImageKey = mIconName
        End With

    End Sub
    Public Sub SetSubItemMessage(vSubItemName As String, vText As String)
        With mSubItemMessage
            ' Both of the first two branches overwrite, and the Hashtable indexer also adds a
            ' missing key. Each name therefore ends with exactly one entry, whether or not it is
            ' the first column.
            If mSubItem0Name = vSubItemName Then
                .Item(vSubItemName) = vText
            ElseIf .ContainsKey(vSubItemName) = True Then
                .Item(vSubItemName) = vText
            Else
                .Add(vSubItemName, vText)
            End If
        End With
    End Sub
    Public Sub SetSubItemDateFormat(vSubItemName As String, vDateFormat As String)
        With mSubItemDateMessage
            If mSubItem0Name = vSubItemName Then
                .Item(vSubItemName) = vDateFormat
            ElseIf .ContainsKey(vSubItemName) = True Then
                .Item(vSubItemName) = vDateFormat
            Else
                .Add(vSubItemName, vDateFormat)
            End If
        End With
    End Sub

    '-----------------------------------------------------------------------
    '   [Sub] Clear         クリア
    '-----------------------------------------------------------------------
    Public Sub Clear()
        mListView.Items.Clear()
    End Sub
End Class
