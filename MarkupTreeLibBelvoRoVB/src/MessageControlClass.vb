' Keeps a two-level registry of output objects, keyed by a name and a sub-name, and broadcasts
' messages and progress updates to every object registered under a name. Each leaf DataClass holds
' its object as the "Ref" reference. The public methods look up the name, loop over its
' sub-entries and hand each leaf to a private worker, which tests the object's type and calls the
' matching member. Most workers run through Form.Invoke, so Form must be set before those calls,
' and the caller waits until the UI thread finishes. eMessageOut is raised after each message
' output.
Imports System.Windows.Forms

Public Class MessageControlClass

    ''' <summary>
    ''' Handlers receive the registry name, the leaf's Name and the message.
    ''' </summary>
    Public Delegate Sub eMessageOutEventHandler(ByRef vName As String, ByVal vContorlName As String, ByRef vMessage As String)

    Public Event eMessageOut As eMessageOutEventHandler
    Private mForm As Form
    Private mcLog As LogClass
    ''' <summary>
    ''' Root of the registry: name, then sub-name, then a leaf holding the object as "Ref".
    ''' </summary>
    Private mControlReference As New DataClass

    Public Property Form As Form
        Get
            Form = mForm
        End Get
        Set(value As Form)
            mForm = value
        End Set
    End Property
    Public ReadOnly Property ControlReference As DataClass
        Get
            ControlReference = mControlReference
        End Get
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' vKey groups the objects that receive the same broadcast; vSubKey tells them apart within the
    ''' group.
    ''' </summary>
    Public Sub RegisterObject(vKey As String, vSubKey As String, ByRef vControlObj As Object)
        'Threadを作る
        ControlReference.CreateThread(vKey).CreateThread(vSubKey).AddReference(vControlObj, "Ref")
    End Sub
    Public Function GetObject(vName As String, vSubName As String) As Object
        ' Follows the same two-level path that RegisterObject builds and returns the leaf's "Ref"
        ' object.
        GetObject = mControlReference.Thread(vName).Thread(vSubName).DataReference("Ref")
    End Function

    ''' <summary>
    ''' Removes a single sub-entry from a group. An unknown group name is ignored.
    ''' </summary>
    Public Sub RemoveControl(vKey As String, vSubKey As String)
        'Threadを取り除く
        If ControlReference.Exists(vKey) = True Then ControlReference.Thread(vKey).RemoveData(vSubKey)
    End Sub

    Public Sub ClearControl(vName As String)
        'Threadを開放する
        If ControlReference.Exists(vName) = True Then
            ' The group's sub-entries are cleared before the name itself is removed, which drops
            ' every object in the group.
            ControlReference.Thread(vName).Clear()
            ControlReference.RemoveData(vName)
        End If
    End Sub


    '-----------------------------------------------------------------------
    'GUI表示
    '-----------------------------------------------------------------------
    '   [Sub] MessageOut    メッセージ出力
    '       Parameters  vMessage    出力メッセージ
    '                   vName       メッセージコントロール名
    '-----------------------------------------------------------------------
    Public Sub MessageOut(vMessage As String, vName As String, Optional vKey As String = "")
        ' An unknown name makes the call do nothing.
        If mControlReference.Exists(vName) = True Then
            With mControlReference.Thread(vName)
                For Each mSubName As String In .Key
                    ' These two types are output on the calling thread. Every other type goes
                    ' through the form's Invoke, which runs on the UI thread and waits for it to
                    ' finish.
                    If TypeOf .Thread(mSubName).DataReference("Ref") Is DataClassMessage Or TypeOf .Thread(mSubName).DataReference("Ref") Is LogClassMessage Then
                        '呼び出し元が本体のスレッドなのでCallを解除する
                        MessageOutSub(.Thread(mSubName), vMessage, vName, vKey)
                    Else
                        ' For a MsgboxMessage, the caller stays blocked until the box is closed,
                        ' because Invoke waits for the call to return.
                        mForm.Invoke(New mFormMessageOutDelegate(AddressOf MessageOutSub), .Thread(mSubName), vMessage, vName, vKey)
                    End If
                Next
            End With
        End If
    End Sub
    Private Delegate Sub mFormMessageOutDelegate(ByRef vThread As DataClass, ByRef vMessage As String, ByRef vName As String, ByRef vKey As String)
    ''' <summary>
    ''' Dispatches on the object's concrete type. Only TextBoxMessage, ListBoxMessage and
    ''' ListViewMessage receive vKey, and an object of any other type is skipped. The event is still
    ''' raised afterward on whichever thread ran this method: the UI thread for invoked types, the
    ''' caller's thread for DataClassMessage and LogClassMessage.
    ''' </summary>
    Private Sub MessageOutSub(ByRef vThread As DataClass, ByRef vMessage As String, ByRef vName As String, ByRef vKey As String)
        With vThread
            If TypeOf .DataReference("Ref") Is LabelMessage Then
                CType(.DataReference("Ref"), LabelMessage).Output(vMessage)
            ElseIf TypeOf .DataReference("Ref") Is TextBoxMessage Then
                CType(.DataReference("Ref"), TextBoxMessage).Output(vMessage, vKey)
            ElseIf TypeOf .DataReference("Ref") Is ListBoxMessage Then
                CType(.DataReference("Ref"), ListBoxMessage).Output(vMessage, vKey)
            ElseIf TypeOf .DataReference("Ref") Is StatusLabelMessage Then
                CType(.DataReference("Ref"), StatusLabelMessage).Output(vMessage)
            ElseIf TypeOf .DataReference("Ref") Is MsgboxMessage Then
                CType(.DataReference("Ref"), MsgboxMessage).Output(vMessage)
            ElseIf TypeOf .DataReference("Ref") Is ListViewMessage Then
                CType(.DataReference("Ref"), ListViewMessage).Output(vMessage, vKey)
            ElseIf TypeOf .DataReference("Ref") Is DataClassMessage Then
                CType(.DataReference("Ref"), DataClassMessage).Output(vMessage)
            ElseIf TypeOf .DataReference("Ref") Is LogClassMessage Then
                CType(.DataReference("Ref"), LogClassMessage).Output(vMessage)
            End If
            '離れた場所におく
            RaiseEvent eMessageOut(vName, .Name, vMessage)
        End With
    End Sub

    '-----------------------------------------------------------------------
    'Progress
    '-----------------------------------------------------------------------
    '   [Sub] CountUp       プログレス加算
    '       Parameters  vName       プログレス名
    '                   vMany       加算量
    '-----------------------------------------------------------------------
    Public Sub CountUp(vName As String, Optional vMany As Integer = 1)
        If mControlReference.Exists(vName) = True Then
            With mControlReference.Thread(vName)
                For Each mSubName As String In .Key
                    ' Every sub-entry is invoked, but only ProgressBarMessage objects react; other
                    ' types in the group are untouched.
                    mForm.Invoke(New mFormCountUpDelegate(AddressOf CountUpSub), .Thread(mSubName), vName, vMany)
                Next
            End With
        End If
    End Sub
    Private Delegate Sub mFormCountUpDelegate(ByRef vThread As DataClass, ByRef vName As String, vMany As Integer)
    ''' <summary>
    ''' vMany is added, but the bar never goes past its maximum (see ProgressBarMessage.CountUp).
    ''' </summary>
    Private Sub CountUpSub(ByRef vThread As DataClass, ByRef vName As String, Optional vMany As Integer = 1)
        With vThread
            If TypeOf .DataReference("Ref") Is ProgressBarMessage Then
                CType(.DataReference("Ref"), ProgressBarMessage).CountUp(vMany)
            End If
        End With
    End Sub


    '-----------------------------------------------------------------------
    '   カウント値を設定する
    '-----------------------------------------------------------------------
    '   [Sub] SetCountValue カウント値設定
    '       Parameters  vName       プログレス名
    '                   vValue      値
    '-----------------------------------------------------------------------
    Public Sub SetCountValue(vName As String, vValue As Long)
        If mControlReference.Exists(vName) = True Then
            With mControlReference.Thread(vName)
                For Each mSubName As String In .Key
                    ' Reuses mFormSetMaxDelegate because SetCountValueSub has the same parameter
                    ' list.
                    mForm.Invoke(New mFormSetMaxDelegate(AddressOf SetCountValueSub), .Thread(mSubName), vName, vValue)
                Next
            End With
        End If
    End Sub
    Private Sub SetCountValueSub(ByRef vThread As DataClass, ByRef vName As String, ByRef vValue As Long)
        With vThread
            If TypeOf .DataReference("Ref") Is ProgressBarMessage Then
                ' The Long value becomes the bar's Integer Value, so it must lie between the bar's
                ' minimum and maximum.
                CType(.DataReference("Ref"), ProgressBarMessage).Value = vValue
            End If
        End With
    End Sub

    '-----------------------------------------------------------------------
    '   プログレスバーの設定をする
    '-----------------------------------------------------------------------
    '   [Sub] SetMax        最大値設定
    '       Parameters  vName       プログレス名
    '                   vMax        最終値
    '-----------------------------------------------------------------------
    Public Sub SetMax(vName As String, vMax As Long)
        If mControlReference.Exists(vName) = True Then
            With mControlReference.Thread(vName)
                For Each mSubName As String In .Key
                    ' Only the maximum changes; the current value is left as it is.
                    mForm.Invoke(New mFormSetMaxDelegate(AddressOf SetMaxSub), .Thread(mSubName), vName, vMax)
                Next
            End With
        End If
    End Sub
    Private Delegate Sub mFormSetMaxDelegate(ByRef vThread As DataClass, ByRef vName As String, ByRef vMax As Long)
    Private Sub SetMaxSub(ByRef vThread As DataClass, ByRef vName As String, ByRef vMax As Long)
        With vThread
            If TypeOf .DataReference("Ref") Is ProgressBarMessage Then
                CType(.DataReference("Ref"), ProgressBarMessage).Max = vMax
            End If
        End With
    End Sub


    '-----------------------------------------------------------------------
    '   振り分けられたコントロールのクリア
    '-----------------------------------------------------------------------
    '   [Sub] Clear         クリア
    '       Parameters  vName       クリアコントロール名
    '-----------------------------------------------------------------------
    Public Sub Clear(vName As String)
        If mControlReference.Exists(vName) = True Then
            With mControlReference.Thread(vName)
                For Each mSubName As String In .Key
                    ' Each sub-entry is cleared on the UI thread. Types with no Clear branch
                    ' below, such as labels and text boxes, keep their content.
                    mForm.Invoke(New mFormClearDelegate(AddressOf ClearSub), .Thread(mSubName), vName)
                Next
            End With
        End If
    End Sub
    Private Delegate Sub mFormClearDelegate(ByRef vThread As DataClass, ByRef vName As String)
    Private Sub ClearSub(ByRef vThread As DataClass, ByRef vName As String)
        With vThread
            ' ProgressBarMessage resets to 0, the list types empty their items, and
            ' StatusLabelMessage blanks its text.
            If TypeOf .DataReference("Ref") Is ProgressBarMessage Then
                CType(.DataReference("Ref"), ProgressBarMessage).Clear()
            ElseIf TypeOf .DataReference("Ref") Is ListBoxMessage Then
                CType(.DataReference("Ref"), ListBoxMessage).Clear()
            ElseIf TypeOf .DataReference("Ref") Is ListViewMessage Then
                CType(.DataReference("Ref"), ListViewMessage).Clear()
            ElseIf TypeOf .DataReference("Ref") Is StatusLabelMessage Then
                CType(.DataReference("Ref"), StatusLabelMessage).Clear()
            End If
        End With
    End Sub

    '-----------------------------------------------------------------------
    'End class
    '-----------------------------------------------------------------------
End Class
