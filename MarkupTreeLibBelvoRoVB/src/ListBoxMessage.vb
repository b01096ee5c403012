' Writes messages into a WinForms ListBox as a bounded log, either inserting new lines at the top
' (Front) or appending them at the bottom (Tail). When the count passes OutputMaxLine, the oldest
' line is dropped from the far end. A numeric key names an existing row index to overwrite in
' place instead of adding a row.
Imports System.Windows.Forms

Public Class ListBoxMessage
    Implements MessageBehavior

    Public Enum eListSequence
        Front
        Tail
    End Enum
    Private mListSequence As eListSequence
    Private mListBox As ListBox
    ''' <summary>
    ''' The constructor always sets this field. A value of -1 turns trimming off.
    ''' </summary>
    Private mOutputMaxLine As Integer = 100
    '-----------------------------------------------------------------------
    '   外部参照
    '-----------------------------------------------------------------------
    Public Property Control As ListBox
        Get
            Control = mListBox
        End Get
        Set(value As ListBox)
            mListBox = value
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

    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '       Parameters  vListBox        対象リストボックス
    '                   vListSequence   表示順
    '-----------------------------------------------------------------------
    Public Sub New(ByRef vListBox As ListBox, Optional vListSequence As eListSequence = eListSequence.Front, Optional vOutputMaxLine As Integer = 100)
        mListBox = vListBox
        mListSequence = vListSequence
        mOutputMaxLine = vOutputMaxLine
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Output        リストボックスに出力
    '       Parameters  vMessage    出力メッセージ
    '-----------------------------------------------------------------------
    Public Sub Output(vMessage As String, Optional vKey As String = "") Implements MessageBehavior.Output
        With mListBox.Items
            ' -1 means "no index", so a new line is added. Example: key "2" with five rows
            ' rewrites row 2 (zero-based); key "7" adds a row because Count is not above 7.
            Dim mKeyNo As Integer = -1
            If IsNumeric(vKey) = True Then
                mKeyNo = vKey
            End If

            If mListSequence = eListSequence.Tail Then
                If mKeyNo = -1 Or .Count <= mKeyNo Then
                    .Add(vMessage)
                Else
                    ' Overwriting does not change Count, so the trim below removes nothing in this
                    ' case.
                    .Item(vKey) = vMessage
                End If

                If mOutputMaxLine <> -1 AndAlso .Count > mOutputMaxLine Then
                    ' Appended lines are the newest, so row 0 is the oldest and is the one
                    ' dropped.
                    .RemoveAt(0)
                End If
            Else
                If mKeyNo = -1 Or .Count <= mKeyNo Then
                    .Insert(0, vMessage)
                Else
                    .Item(vKey) = vMessage
                End If

                If mOutputMaxLine <> -1 AndAlso .Count > mOutputMaxLine Then
                    ' Front mode inserts at 0, so the last row is the oldest. Example: with a
                    ' limit of 100, a 101st line removes row 100.
                    .RemoveAt(.Count - 1)
                End If
            End If
        End With
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Clear         クリア
    '-----------------------------------------------------------------------
    Public Sub Clear()
        mListBox.Items.Clear()
    End Sub
End Class
