''' <summary>
''' Product ID check at startup. The ID and the user name are kept in gConfig ("ProductID",
''' "UserName"). No key scheme comes with these sources, so ValidProductID accepts no ID and the
''' program always runs as trial use.
''' </summary>
Public Class AppProductIdClass
    Private Shared mAsked As Boolean = False    ' この実行中にすでに入力画面を出した

    '-----------------------------------------------------------------------
    '   [Function] CheckProductIDStartup    起動時のチェック
    '       Return  True = 起動を続ける（キャンセルは試用として続ける）
    '-----------------------------------------------------------------------
    Public Shared Function CheckProductIDStartup() As Boolean
        If ValidProductID(gConfig.DataValue("ProductID")) Then
            Return True
        End If
        ' 入力画面は1回の実行で1度だけ（2つ目以降のウィンドウでは出さない）
        If mAsked Then
            Return True
        End If
        mAsked = True
        Using xForm As New FormProductID
            xForm.ShowDialog()
            ' ProductIDは有効なIDが入力された時だけ空でない
            If xForm.ProductID <> "" Then
                gConfig.AddData(xForm.ProductID, "ProductID")
            End If
        End Using
        Return True
    End Function
    '-----------------------------------------------------------------------
    '   [Function] FormatProductID  入力されたIDの正規化
    '       前後の空白と区切り（-、空白）を除き、大文字にする
    '-----------------------------------------------------------------------
    Public Shared Function FormatProductID(vID As String) As String
        Return vID.Trim.Replace("-", "").Replace(" ", "").ToUpper
    End Function
    '-----------------------------------------------------------------------
    '   [Function] ValidProductID   IDの検証
    '       キーの仕組みが無いため、どのIDも受け付けない
    '-----------------------------------------------------------------------
    Public Shared Function ValidProductID(vID As String) As Boolean
        Return False
    End Function
    '-----------------------------------------------------------------------
    '   [Sub] SetUserName   ユーザー名の記録
    '-----------------------------------------------------------------------
    Public Shared Sub SetUserName(vUserName As String)
        gConfig.AddData(vUserName, "UserName")
    End Sub

End Class
