''' <summary>
''' About dialog: logo, product name, version and copyright from the assembly, and an OK button.
''' </summary>
Public Class FormAboutBox

    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '-----------------------------------------------------------------------
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        Const cMargin As Integer = 12

        With My.Application.Info
            Me.Text = .ProductName & " のバージョン情報"
            lblInfo.Text = .ProductName & Environment.NewLine &
                           "バージョン " & .Version.ToString & Environment.NewLine &
                           .Copyright
        End With

        ' Mono では読み込んだままの 24bpp 画像を PictureBox.Image が描かず、AutoSize も表示時まで
        ' 大きさを変えないので、画像を複製し、大きさはここで画像に合わせる
        picLogo.Image = New Bitmap(My.Resources.MarkupTreeLogo400)
        picLogo.Size = picLogo.Image.Size

        lblInfo.Location = New Point(cMargin, picLogo.Bottom + cMargin)

        Dim xFont As New AppFontSettingClass
        xFont.SetFont(Me)

        ' 配置はフォント設定後のラベルの大きさで決める
        Dim xWidth As Integer = Math.Max(Math.Max(picLogo.Width, lblInfo.PreferredWidth), 240)
        btnOK.Location = New Point(cMargin + xWidth - btnOK.Width, lblInfo.Top + lblInfo.PreferredHeight + cMargin)
        Me.ClientSize = New Size(xWidth + cMargin * 2, btnOK.Bottom + cMargin)
    End Sub

End Class
