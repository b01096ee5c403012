Imports System.IO

''' <summary>
''' The Help menu's version box, the status bar (message, progress bar) and F1.
''' </summary>
Public Class HelpStatusTests

    ' Closes the first FormAboutBox that opens and keeps where its logo and text were.
    Private WithEvents mAboutTimer As New Timer With {.Interval = 50}
    ''' <summary>
    ''' The about box is closed before PerformClick returns, so its logo bounds and label are kept
    ''' in these fields for the assertions that run afterwards.
    ''' </summary>
    Private mLogo As Rectangle
    Private mInfo As Label

    ''' <summary>
    ''' Each 50 ms tick scans the open forms; the first FormAboutBox found gives up its first
    ''' PictureBox bounds and first Label, and is closed, which hands control back to the test.
    ''' </summary>
    Private Sub mAboutTimer_Tick(sender As Object, e As EventArgs) Handles mAboutTimer.Tick
        For Each xForm As Form In Application.OpenForms
            If TypeOf xForm Is FormAboutBox Then
                mLogo = xForm.Controls.OfType(Of PictureBox)().First().Bounds
                mInfo = xForm.Controls.OfType(Of Label)().First()
                ' The timer stops before Close, so a later tick cannot capture or close a second
                ' about box.
                mAboutTimer.Stop()
                xForm.Close()
                Exit For
            End If
        Next
    End Sub

    ' Samples the progress bar while a load runs (their DoEvents let the timer tick).
    Private WithEvents mProgressTimer As New Timer With {.Interval = 1}
    Private mProgressBar As ToolStripProgressBar
    Private mMaxSeen As Integer

    ''' <summary>
    ''' The largest value seen is kept because the bar is back at 0 once LoadSource returns, as
    ''' asserted afterwards.
    ''' </summary>
    Private Sub mProgressTimer_Tick(sender As Object, e As EventArgs) Handles mProgressTimer.Tick
        mMaxSeen = Math.Max(mMaxSeen, mProgressBar.Value)
    End Sub

    ''' <summary>
    ''' Lines(3) gives "&lt;p&gt;1&lt;/p&gt;", "&lt;p&gt;2&lt;/p&gt;" and "&lt;p&gt;3&lt;/p&gt;"
    ''' joined by CRLF, one paragraph per line.
    ''' </summary>
    Private Shared Function Lines(vCount As Integer) As String
        Return String.Join(vbCrLf, Enumerable.Range(1, vCount).Select(Function(i) "<p>" & i & "</p>"))
    End Function

    <Fact>
    Public Sub AboutShowsLogoThenNameAndVersion()
        Dim xForm As FormMarkupMain = StartMainWindow()
        Try
            mAboutTimer.Start()
            xForm.mnuAbout.PerformClick()
            ' The logo must be shown at the resource image's own size.
            Assert.Equal(Global.MarkupTree.My.Resources.Resources.MarkupTreeLogo400.Size, mLogo.Size)
            Assert.Contains("MarkupTree", mInfo.Text)
            Assert.Contains("バージョン ", mInfo.Text)
            ' The text must begin below the logo and end inside the dialog's client area.
            Assert.True(mInfo.Top >= mLogo.Bottom)
            Assert.True(mInfo.Bottom <= mInfo.Parent.ClientSize.Height)
        Finally
            xForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StatusMessageIsClearedByDoubleClick()
        Dim xForm As FormMarkupMain = StartMainWindow()
        Try
            xForm.App.Msg.MessageOut("メッセージ", "SBar")
            Assert.Equal("メッセージ", xForm.StatusLabel1.Text)
            ' The status strip hands a mouse double-click to the item like this (Mono).
            GetType(ToolStripItem).GetMethod("HandleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(xForm.StatusLabel1, New Object() {2, EventArgs.Empty})
            ' A click count of 2 passed to HandleClick is treated as the double-click, which
            ' empties the label.
            Assert.Equal("", xForm.StatusLabel1.Text)
        Finally
            xForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ProgressBarRunsDuringLoad()
        Dim xFile As String = Path.GetTempFileName() & ".html"
        ' The opening tag line, 3000 paragraph lines and the closing tag line make 3002 lines,
        ' which is the Maximum expected below.
        File.WriteAllText(xFile, "<html><body>" & vbCrLf & Lines(3000) & vbCrLf & "</body></html>")
        Dim xForm As FormMarkupMain = StartMainWindow()
        mProgressBar = xForm.ToolStripProgressBar1
        Try
            mProgressTimer.Start()
            Assert.True(xForm.LoadSource(xFile))
            ' The timer only samples, so 1000 is a lower bound showing the bar moved during the
            ' load, not an exact count.
            Assert.True(mMaxSeen >= 1000)
            Assert.Equal(3002, mProgressBar.Maximum)
            ' After the load the bar is reset to 0 and the status message is left empty.
            Assert.Equal(0, mProgressBar.Value)
            Assert.Equal("", xForm.StatusLabel1.Text)
        Finally
            mProgressTimer.Stop()
            xForm.Close()
            File.Delete(xFile)
        End Try
    End Sub

    <Fact>
    Public Sub F1MovesFocusToTree()
        Dim xForm As FormMarkupMain = StartMainWindow()
        Try
            xForm.Activate()
            ' Focus starts on a toolbar item, so the tree can only be focused if F1 moves it
            ' there.
            xForm.ToolStripWriteSetting.Focus()
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(xForm, New Object() {New KeyEventArgs(Keys.F1)})
            ' Pending focus messages are processed before the tree's Focused state is read.
            Application.DoEvents()
            Assert.True(xForm.TreeView1.Focused)
        Finally
            xForm.Close()
        End Try
    End Sub

End Class
