''' <summary>
''' The start to the main window, behind the product-ID check.
''' </summary>
Public Class StartupTests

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
            xForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TypedProductIdIsRefused()
        Dim xID As String = AppProductIdClass.FormatProductID(" abcd-1234 efgh ")
        Assert.Equal("ABCD1234EFGH", xID)
        Assert.False(AppProductIdClass.ValidProductID(xID))
    End Sub

End Class
