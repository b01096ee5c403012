' Handles startup for a single-instance program. The first launch creates the shared file list if
' it is absent and parses its arguments. Each later launch is redirected here, where its arguments
' are parsed again into the shared command object and a new main form is opened instead of raising
' an existing one.
Imports MarkupTreeLib.BelvoRo
Imports MarkupTreeLib.BelvoRo.Markup
Imports MarkupTreeLib.BelvoRo.VB

Namespace My
    ''' <summary>
    ''' アプリケーション
    ''' </summary>
    Partial Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' アプリケーション 
            If gFileList Is Nothing Then gFileList = New AppFileListClass()

            SetCommandLine(e.CommandLine)
        End Sub

        Private Sub MyApplication_StartupNextInstance(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            ' コマンド ライン 
            SetCommandLine(e.CommandLine)
            ' 前面に出す 
            e.BringToForeground = False
            ' 新しいインスタンス 
            Dim f As New FormMarkupMain()
            f.Show()
        End Sub

        Private Sub SetCommandLine(ByVal vCommandLine As System.Collections.ObjectModel.ReadOnlyCollection(Of String))
            ' An empty command line gives an upper bound of -1, which makes a zero-length array.
            Dim arg(vCommandLine.Count - 1) As String
            Dim i As Integer
            For Each s As String In vCommandLine
                arg(i) = s
                i += 1
            Next
            ' コマンド ライン 
            gCommand = New CommandLineClass(arg, True)
        End Sub

    End Class

End Namespace
