' Shows a list of word suggestions for a text control and writes the chosen word back into it.
' DispWord fills and preselects the list from a DataClass, based on the control's current text.
' The host's text box forwards its key events to CommonKeyDownProc and CommonTextBoxKeyUp, which
' move the selection, accept a word or hide the form. Double-click, Tab or Enter in the list also
' accepts a word. The timer hides the form once focus has left both the list and the control.
Imports System.Text.RegularExpressions
Imports MarkupTreeLib

Public Class FormIncrementalSearch
    Private mCurrentControl As Control
    Private mMultiWord As Boolean
    ''' <summary>
    ''' Prefix placed in front of every inserted suggestion.
    ''' </summary>
    Private mWordTopAdd As String = ""


    Private Sub FormIncrementalSearch_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim vAppFontSetting As New AppFontSettingClass
        vAppFontSetting.SetIncrementalSearchFont(Me)
    End Sub

    Public Property MultiWord() As Boolean
        Get
            Return mMultiWord
        End Get
        Set(ByVal Value As Boolean)
            mMultiWord = Value
        End Set
    End Property

    Public Property WordTopAdd() As String
        Get
            Return mWordTopAdd
        End Get
        Set(ByVal Value As String)
            mWordTopAdd = Value
        End Set
    End Property

    Public Property CurrentControl() As Control
        Get
            Return mCurrentControl
        End Get
        Set(ByVal Value As Control)
            mCurrentControl = Value
        End Set
    End Property

    ''' <summary>
    ''' Matching is a case-insensitive substring test of each item's "Text" against the typed text.
    ''' For example, typing "ra" with items "grape" and "rat" lists both. Because "rat" is the first
    ''' item that begins with "RA", it is selected at index 1. Index 0 is selected when no item is a
    ''' prefix match.
    ''' </summary>
    Public Sub DispWord(vData As MarkupTreeLib.BelvoRo.VB.DataClass, vControl As Control, Optional DeleteChar As String = "")
        Dim vThread As MarkupTreeLib.BelvoRo.VB.DataClass
        Dim vKey As String
        Dim vCount As Integer = 0
        Dim vPlaceIndex As Integer = -1
        Dim vPlace As String

        Call Me.Hide()

        mCurrentControl = vControl
        With lstWords
            .Items.Clear()

            vPlace = vControl.Text.ToUpper
            If DeleteChar <> "" Then
                vPlace = vPlace.Replace(DeleteChar, "")
            End If

            ' In multi-word mode only the trailing token after the last space is matched.
            If mMultiWord Then
                vPlace = MarkupTreeLib.BelvoRo.VB.CommonLibClass.GetStringWithRegEx(vPlace, " *([^ ]+?)$", RegexOptions.None)
            End If

            With vData
                ' Sorting first keeps the list alphabetical, so the first prefix match found is
                ' also the alphabetically first one.
                Call .Sort(MarkupTreeLib.BelvoRo.VB.DataClass.eSortOrder.Ascending, MarkupTreeLib.BelvoRo.VB.DataClass.eItemType.Value, MarkupTreeLib.BelvoRo.VB.DataClass.eValueType.String)
                For Each vKey In .Key
                    vThread = .Thread(vKey)
                    If vThread.DataValue("Text").ToUpper.IndexOf(vPlace, 0, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                        lstWords.Items.Add(vThread.DataValue("Text"))
                        ' The length check guards Substring against items shorter than the typed
                        ' text.
                        If vPlace.Length <= vThread.DataValue("Text").Length AndAlso vPlace = vThread.DataValue("Text").Substring(0, vPlace.Length).ToUpper AndAlso vPlaceIndex = -1 Then
                            vPlaceIndex = vCount
                        End If
                        vCount += 1
                    End If
                    vThread = Nothing
                Next
            End With
            If .Items.Count > 0 Then
                If vPlaceIndex = -1 Then
                    .SelectedIndex = 0
                Else
                    .SelectedIndex = vPlaceIndex
                End If
            End If
        End With
    End Sub

    Private Sub lstWords_DoubleClick(sender As Object, e As EventArgs) Handles lstWords.DoubleClick
        Call PasteText()
    End Sub

    ''' <summary>
    ''' Escape returns focus to the text control so typing can continue.
    ''' </summary>
    Private Sub lstWords_KeyUp(sender As Object, e As KeyEventArgs) Handles lstWords.KeyUp
        Try
            Select Case e.KeyCode
                Case Keys.Tab, Keys.Enter
                    Call PasteText()
                Case Keys.Escape
                    Call Hide()
                    mCurrentControl.Focus()
            End Select
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    Private Sub PasteText()
        With lstWords
            If .SelectedIndex > -1 Then
                Call Hide()
                If mMultiWord Then
                    ' "[^ ]*$" with count 1 replaces only the trailing partial word, leaving
                    ' earlier words intact.
                    Dim reg As New Regex("[^ ]*$")
                    Dim vWord As String = CType(.Items(.SelectedIndex), String)
                    mCurrentControl.Text = reg.Replace(mCurrentControl.Text, mWordTopAdd & vWord, 1, 0)
                    mCurrentControl.Text = DeleteDuplicateWord(mCurrentControl.Text)
                Else
                    ' Leaves the text alone when it already equals the item ignoring case, so the
                    ' user's casing is not overwritten.
                    If mCurrentControl.Text.ToUpper <> .Items(.SelectedIndex).ToString.ToUpper Then
                        mCurrentControl.Text = mWordTopAdd & .Items(.SelectedIndex)
                    End If
                End If
                ' The cast requires the current control to be a TextBox. The caret is moved to the
                ' end.
                CType(mCurrentControl, TextBox).SelectionStart = mCurrentControl.Text.Length
            End If
        End With
    End Sub

    ''' <summary>
    ''' Collapses runs of the same word repeated back to back, for example "red blue blue" becomes
    ''' "red blue". The comparison is case-sensitive, so "Blue blue" is kept.
    ''' </summary>
    Private Function DeleteDuplicateWord(ByVal aWords As String) As String
        Return Regex.Replace(aWords, "(?<=^|\s)([^ \t]+)(?:\s+\1)+(?=\s|$)", "$1")
    End Function

    ''' <summary>
    ''' Errors are swallowed so a tick never raises.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            If Visible AndAlso Not mCurrentControl Is Nothing AndAlso Not lstWords.Focused AndAlso Not mCurrentControl.Focused Then Call Hide()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when Tab or Enter was consumed to insert a word, so the caller can
    ''' suppress the key. Unlike PasteText, this path does not remove duplicate words.
    ''' </summary>
    Public Function CommonKeyDownProc(vKeys As Keys) As Boolean
        If vKeys = Keys.Down Or vKeys = Keys.Up Then
            If Visible Then
                With lstWords
                    .Focus()
                    ' The bounds checks keep Down at the last item and Up at the first item from
                    ' moving the selection.
                    If vKeys = Keys.Down AndAlso .SelectedIndex >= 0 AndAlso .SelectedIndex < .Items.Count - 1 Then
                        .SelectedIndex += 1
                    End If
                    If vKeys = Keys.Up AndAlso .SelectedIndex >= 1 AndAlso .SelectedIndex <= .Items.Count - 1 Then
                        .SelectedIndex -= 1
                    End If
                End With
            End If
        ElseIf vKeys = Keys.Tab Or vKeys = Keys.Enter Then
            If Visible Then
                With lstWords
                    If .SelectedIndex > -1 Then
                        If MultiWord Then
                            Dim reg As New Regex("[^ ]*$")
                            CurrentControl.Text = reg.Replace(CurrentControl.Text, WordTopAdd & .Items(.SelectedIndex), 1, 0)
                        Else
                            If CurrentControl.Text.ToUpper <> .Items(.SelectedIndex).ToString.ToUpper Then
                                CurrentControl.Text = WordTopAdd & .Items(.SelectedIndex)
                            End If
                        End If
                        CType(CurrentControl, TextBox).SelectionStart = CurrentControl.Text.Length
                    End If
                End With
                Call Hide()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Navigation and modifier keys fall into the empty first branch and return False, so they do
    ''' not refresh the list. Because And binds tighter than Or, each Ctrl test pairs with its own
    ''' key. Every other key, and Up or Down while hidden, returns True.
    ''' </summary>
    Public Function CommonTextBoxKeyUp(ByVal e As KeyEventArgs, ByRef vNotUpDownKey As Boolean) As Boolean
        If (e.KeyCode = Keys.Tab OrElse e.KeyCode = Keys.None OrElse e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Enter OrElse e.Shift) Or e.Control And e.KeyCode = Keys.C Or e.Control And e.KeyCode = Keys.A Or e.KeyCode = Keys.ControlKey Or e.KeyCode = Keys.Home Or e.KeyCode = Keys.End Then
        ElseIf e.KeyCode = Keys.Escape OrElse e.KeyCode = Keys.Right Then
            Call Hide()
        ElseIf e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down Then
            ' The ByRef flag is only ever cleared here, never set.
            vNotUpDownKey = False
            If Visible Then
                Me.Focus()
            Else
                Return True
            End If
        Else
            Return True
        End If
        Return False
    End Function
End Class
