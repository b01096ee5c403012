Imports System.IO

''' <summary>
''' Starts main windows the way the program does, in a settings folder of their own, and answers
''' the product-ID dialog with Cancel as a trial user does. Message boxes are closed and their
''' texts kept in Messages. The topmost dialog is answered first; the product-ID dialog, message
''' boxes and file dialogs take the answers queued in Answers.
''' </summary>
Public Module AppHarness

    Private mTimer As Timer
    Public Messages As New List(Of String)
    Public Answers As New Queue(Of Object)

    Public Function StartMainWindow() As FormMarkupMain
        If mTimer Is Nothing Then
            Dim xHome As String = Path.Combine(Path.GetTempPath(), "mt-home-" & Guid.NewGuid().ToString("N"))
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", xHome)
            ' Mono's file dialogs open on the desktop folder, which a fresh machine may lack.
            Directory.CreateDirectory(Path.Combine(xHome, "Desktop"))
            File.WriteAllText(Path.Combine(xHome, "user-dirs.dirs"), "XDG_DESKTOP_DIR=""" & Path.Combine(xHome, "Desktop") & """" & vbLf)
            ' The test host is not the program's folder, so the bundled files are put where the
            ' program keeps its copies.
            Dim xFolder As String = Path.Combine(xHome, "BelvoRo", "MarkupTree")
            Directory.CreateDirectory(xFolder)
            For Each xName As String In {"MarkupTree.xml", "MarkupTreeLib.db"}
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, xName), Path.Combine(xFolder, xName))
            Next
            mTimer = New Timer With {.Interval = 50}
            AddHandler mTimer.Tick, AddressOf AnswerDialogs
            mTimer.Start()
        End If
        If gFileList Is Nothing Then gFileList = New AppFileListClass()
        ' The last window closing ended the program, its databases and its message loop (the quit
        ' message is let through); the next window is a new run.
        If gForms.Count = 0 Then
            Application.DoEvents()
            gSqlLib = Nothing
            gSqlWork = Nothing
        End If
        Dim xForm As New FormMarkupMain()
        xForm.Show()
        Application.DoEvents()
        Return xForm
    End Function

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each xForm As Form In Application.OpenForms.Cast(Of Form)().Reverse()
            If TypeOf xForm Is FormProductID Then
                With CType(xForm, FormProductID)
                    If Answers.Count > 0 AndAlso TypeOf Answers.Peek() Is String Then
                        .txtProductID.Text = CStr(Answers.Dequeue())
                        ' Clicked after this tick, so that the timer answers the message box it shows.
                        .BeginInvoke(New MethodInvoker(AddressOf .btnOK.PerformClick))
                    Else
                        .btnCancel.PerformClick()
                    End If
                End With
                Exit For
            ElseIf xForm.GetType().Name.Contains("MessageBox") Then
                Dim xText = xForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Messages.Add(If(xText Is Nothing, xForm.Text, CStr(xText.GetValue(xForm))))
                If Answers.Count > 0 AndAlso TypeOf Answers.Peek() Is DialogResult Then
                    xForm.DialogResult = CType(Answers.Dequeue(), DialogResult)
                Else
                    xForm.Close()
                End If
                Exit For
            ElseIf Answers.Count > 0 AndAlso TypeOf Answers.Peek() Is String Then
                Dim xCombo = FindControls(xForm).OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                Dim xButton = FindControls(xForm).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save" OrElse b.Text.Replace("&", "") = "Open")
                If xCombo IsNot Nothing AndAlso xButton IsNot Nothing Then
                    xCombo.Text = CStr(Answers.Dequeue())
                    xButton.PerformClick()
                    Exit For
                End If
            End If
        Next
    End Sub

    Private Iterator Function FindControls(vParent As Control) As IEnumerable(Of Control)
        For Each xControl As Control In vParent.Controls
            Yield xControl
            For Each xChild In FindControls(xControl)
                Yield xChild
            Next
        Next
    End Function

    ''' <summary> Closes a window without the save question. </summary>
    Public Sub Discard(vForm As FormMarkupMain)
        vForm.App.Undo.UpdateFlag = False
        vForm.Close()
        Messages.Clear()
    End Sub

    ''' <summary> A key as it reaches the window's shortcuts from the focused control; True when one took it. </summary>
    Public Function Press(vControl As Control, vKeys As Keys) As Boolean
        Dim xKey As Message = Message.Create(vControl.Handle, &H100, New IntPtr(vKeys And Keys.KeyCode), IntPtr.Zero)
        Return CBool(GetType(Control).GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(vControl, {xKey, vKeys}))
    End Function

    ''' <summary> Lets the form's timers run, as they do before a user's next click or key. </summary>
    Public Sub Wait()
        For i As Integer = 1 To 10
            Threading.Thread.Sleep(20)
            Application.DoEvents()
        Next
    End Sub

    ''' <summary> The menu item with that tag, in the items or their submenus. </summary>
    Public Function Item(vItems As ToolStripItemCollection, vTag As String) As ToolStripMenuItem
        For Each xItem As ToolStripItem In vItems
            If TypeOf xItem Is ToolStripMenuItem Then
                If CStr(xItem.Tag) = vTag Then Return CType(xItem, ToolStripMenuItem)
                Dim xFound As ToolStripMenuItem = Item(CType(xItem, ToolStripMenuItem).DropDownItems, vTag)
                If xFound IsNot Nothing Then Return xFound
            End If
        Next
        Return Nothing
    End Function

End Module
