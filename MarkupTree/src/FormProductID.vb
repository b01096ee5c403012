' Asks for a product ID and exposes the accepted, formatted value through ProductID. Loading
' clears the value and Cancel clears it again. OK keeps the formatted ID and the user name only
' when AppProductIdClass validates the ID, so an empty ProductID afterwards means no valid ID was
' accepted.
Option Explicit On
Option Strict On


Public Class FormProductID

    Private mProductID As String

    Public Property ProductID() As String
        Get
            Return mProductID
        End Get
        Set(ByVal value As String)
            mProductID = value
        End Set
    End Property

    Private Sub FormProductID_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            mProductID = ""
            lblMessage.Text = "本製品を購入された方はプロダクトIDを入力してOKボタンを押して下さい。" &
                                Environment.NewLine &
                                Environment.NewLine &
                                "本製品を試用される方はプロダクトIDを入力せずキャンセルボタンを押してください。"

            Dim font As New AppFontSettingClass()
            font.SetFont(Me)

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            ' Empty input is refused before any formatting.
            If txtProductID.Text = "" Then
                MsgBox("プロダクトIDを入力してください。", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' The formatted text, not the raw input, is what gets validated and stored. If it is
            ' invalid, ProductID keeps its value and the form stays open for another try.
            Dim mFormatedID As String = AppProductIdClass.FormatProductID(txtProductID.Text)

            If AppProductIdClass.ValidProductID(mFormatedID) = True Then
                mProductID = mFormatedID
                AppProductIdClass.SetUserName(txtUserName.Text)

                MsgBox("お買い上げ、ありがとうございます。", MsgBoxStyle.Information)

                ' Hide, unlike Close, never disposes the form, so the caller can still read
                ' ProductID.
                Me.Hide()
            Else
                MsgBox("プロダクトIDが間違っています。", MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            mProductID = ""
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

End Class
