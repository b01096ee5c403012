''' <summary>
''' Records each message as a new child entry in a DataClass list, either appended at the end (Tail)
''' or inserted at position 1 (Front), and trims the list once it passes OutputMaxLine. Each entry
''' holds the message under NameOfMessage, plus the fixed texts from SetSubItemMessage, plus the
''' current time formatted by each pattern from SetSubItemDateFormat. Those setters must run before
''' Output for their fields to appear. MessageControlClass calls Output for this type on the
''' caller's own thread, not through the form.
''' </summary>
Public Class DataClassMessage
    Implements MessageBehavior

    Public Enum eListSequence
        Front
        Tail
    End Enum

    Private mListSequence As eListSequence
    Private mDataClass As DataClass
    ''' <summary>
    ''' The constructor always overwrites this, and its default argument of 0 turns trimming off.
    ''' The 100 here is never the limit that applies; a limit comes only from the constructor or the
    ''' OutputMaxLine property.
    ''' </summary>
    Private mOutputMaxLine As Integer = 100
    Private mNameOfMessage As String = "Message"
    ''' <summary>
    ''' Sub-item name mapped to fixed text, copied into every new entry.
    ''' </summary>
    Private mSubItemMessage As New Hashtable
    ''' <summary>
    ''' Sub-item name mapped to a Format pattern, applied to the time of each Output.
    ''' </summary>
    Private mSubItemDateMessage As New Hashtable
    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public Property Control As DataClass
        Get
            Control = mDataClass
        End Get
        Set(value As DataClass)
            mDataClass = value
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
    '-----------------------------------------------------------------------
    '       Parameters  vDataClass      対象データクラス
    '-----------------------------------------------------------------------
    Public Sub New(ByRef vDataClass As DataClass, Optional vListSequence As eListSequence = eListSequence.Tail, Optional vOutputMaxLine As Integer = 0)
        mDataClass = vDataClass
        mListSequence = vListSequence
        mOutputMaxLine = vOutputMaxLine

    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Output        データクラスに出力
    '       Parameters  vMessage    出力メッセージ
    '-----------------------------------------------------------------------
    Public Sub Output(vMessage As String, Optional vKey As String = "") Implements MessageBehavior.Output
        With mDataClass
            If mListSequence = eListSequence.Tail Then
                Dim mItem As DataClass
                mItem = .CreateThread("")
                SetSubItem(mItem, vMessage)
                ' Example: with a limit of 3, a fourth message makes Count 4, so entry 1 (the
                ' oldest in Tail mode) is removed and three remain. A limit of 0 skips trimming.
                If .Count > mOutputMaxLine And mOutputMaxLine <> 0 Then .RemoveDataOfNumber(1)
            Else
                Dim mItem As DataClass
                mItem = .InsertThread(1, "")

                SetSubItem(mItem, vMessage)
                ' In Front mode new entries take position 1, so the oldest sits at position Count.
                ' Its child data is cleared before the entry itself is removed.
                If .Count > mOutputMaxLine And mOutputMaxLine <> 0 Then
                    .ThreadOfNumber(.Count).Clear()
                    .RemoveDataOfNumber(.Count)
                End If
            End If

        End With

    End Sub
    Private Sub SetSubItem(ByRef vDataClass As DataClass, ByRef vMessage As String)
        With vDataClass
            ' One timestamp is taken for the whole entry, so every date sub-item shows the same
            ' instant.
            Dim mDate As Date = Now
            .AddData(vMessage, mNameOfMessage)
            ' A Hashtable has no defined key order, so the order in which these sub-items are
            ' added is not fixed.
            For Each mItemName As String In mSubItemMessage.Keys
                .AddData(mSubItemMessage(mItemName), mItemName)
            Next

            For Each mItemName As String In mSubItemDateMessage.Keys
                .AddData(Format(mDate, mSubItemDateMessage(mItemName)), mItemName)
            Next

        End With

    End Sub
    Public Sub SetSubItemMessage(vSubItemName As String, vText As String)
        With mSubItemMessage
            ' Replaces the text for an existing name or adds the name, keeping one entry per name.
            ' The change affects only entries created by later Output calls.
            If .ContainsKey(vSubItemName) = True Then
                .Item(vSubItemName) = vText
            Else
                .Add(vSubItemName, vText)
            End If
        End With
    End Sub
    Public Sub SetSubItemDateFormat(vSubItemName As String, vDateFormat As String)
        With mSubItemDateMessage
            If .ContainsKey(vSubItemName) = True Then
                .Item(vSubItemName) = vDateFormat
            Else
                .Add(vSubItemName, vDateFormat)
            End If
        End With
    End Sub

End Class
