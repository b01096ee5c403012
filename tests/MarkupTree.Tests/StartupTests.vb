''' <summary>
''' The start to the main window, behind the product-ID check.
''' </summary>
Public Class StartupTests

    ''' <summary>
    ''' Starts a window with no answer queued and checks what it opens with: no message, a markup
    ''' application, the two toolbar boxes' texts, a tree holding only its top node, and a
    ''' colour-list path present in gConfig.
    ''' </summary>
    <Fact>
    Public Sub StartCreatesMainWindowWithMarkupApplicationAndTree()
        Dim xForm As FormMarkupMain = StartMainWindow()
        Try
            Assert.Empty(Messages)
            Assert.IsType(Of AppMarkupApplicationClass)(xForm.App)
            Assert.Equal("Markup", xForm.ToolStripSourceType.Text)
            Assert.Equal("標準", xForm.ToolStripWriteSetting.Text)
            Assert.Equal(1, xForm.TreeView1.Nodes.Count)
            Assert.Equal("トップノード", xForm.TreeView1.Nodes(0).Text)
            Assert.True(gConfig.ExistsOfPath("\Home\Markup\SettingTypeList\SettingType\SettingTypeType\livColorList"))
        Finally
            ' Closing in Finally keeps a failed assertion from leaving this window open for the
            ' tests that follow.
            xForm.Close()
        End Try
    End Sub

    <Theory>
    <InlineData("", "プロダクトIDを入力してください。")>
    <InlineData(" abcd-1234 efgh ", "プロダクトIDが間違っています。")>
    <InlineData(Nothing, Nothing)>
    Public Sub ProductIdDialogRefusesEmptyAndTypedIdsAndCancelRunsAsTrial(vID As String, vMessage As String)
        ' The dialog shows once a run; this start is a new run's.
        GetType(AppProductIdClass).GetField("mAsked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, False)
        ' The Nothing row queues no answer, so it expects no message at all.
        If vID IsNot Nothing Then Answers.Enqueue(vID)
        Messages.Clear()
        Dim xForm As FormMarkupMain = StartMainWindow()
        Try
            ' Each typed ID, whether empty or padded with spaces, must give exactly one message.
            ' In all three rows the stored ProductID stays empty.
            Assert.Equal(If(vMessage Is Nothing, New String() {}, {vMessage}), Messages.ToArray())
            Assert.Equal("", gConfig.DataValue("ProductID"))
        Finally
            xForm.Close()
        End Try
    End Sub

End Class
