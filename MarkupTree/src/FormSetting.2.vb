' Takes the application object through a write-only property and, on closing, passes the form and
' its split container to SaveFormSetting, sets a Cancel result and clears gFormSetting, routing
' any exception to ErrorMessage.
Imports MarkupTreeLib.BelvoRo.VB
Imports ErrMessage = MarkupTreeLib.BelvoRo.VB.MessageControlClass

Partial Public Class FormSetting
    Inherits System.Windows.Forms.Form

    Private WithEvents mTreeCtrl As TreeAndPanelContorlClass
    Private WithEvents mMsg As MessageControlClass

    Public WriteOnly Property App() As AppApplicationInterface
        Set(ByVal value As AppApplicationInterface)
            mApp = value
        End Set
    End Property


    Private Sub FormSetting_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try
            SaveFormSetting(Me, SplitContainer1, Nothing)
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            ' Cleared last, so gFormSetting is reset only when saving did not throw.
            gFormSetting = Nothing

        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

End Class
