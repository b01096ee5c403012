' Decides whether one CSS tree node matches a search condition. CheckConditionSub picks the node's
' type from the keys in its data, builds the text for that type, and passes it to SearchString
' only when the condition's matching checkbox (chkCssSelector, chkCssComment, chkCssAtRule or
' chkCssExclusion) reads "True".
Imports MarkupTreeLib.BelvoRo.VB

Public Class AppCssNodeSelectClass
    Inherits AppBaseNodeSelectClass

    '機能：条件にマッチするノードがあるか調件（メイン処理部分）
    '引数：vNodeData       テキストデータを格納している階層構造のThreadクラス
    '    ：vConditionData　検索条件
    '    ：vDirect         True  検索対象の文字列をmTargetStringに格納する
    '　　　　　　　　       False mTargetStringに格納しない
    '戻値：True  条件にマッチする
    '    ：False 条件にマッチしない
    Protected Overrides Function CheckConditionSub(ByVal vNodeData As DataClass, ByVal vConditionData As DataClass, ByVal vDirect As Boolean) As Boolean
        Dim vTempData As DataClass
        Dim vFind As Boolean
        Dim vTargetText As String

        ' vTempData collects one declaration per property row; it is later joined with spaces to
        ' form the body of the selector text.
        vTempData = New DataClass
        vFind = False
        vTargetText = ""

        With vNodeData
            If .Exists("SelectorType") Then
                With .Thread("SelectorType")
                    If .Exists("grdCssProperty") Then
                        With .Thread("grdCssProperty").Thread("List")
                            For Each Key As String In .Key
                                With .Thread(Key)
                                    If .DataValue("0").Length > 0 Or .DataValue("1").Length > 0 Then
                                        If .DataValue("2") = Boolean.TrueString Then
                                            vTempData.AddData("/* " & .DataValue("0") & ":" & .DataValue("1") & "; */", "")
                                        Else
                                            vTempData.AddData(.DataValue("0") & ":" & .DataValue("1") & ";", "")
                                        End If

                                    End If
                                End With
                            Next
                        End With
                    End If
                    vTargetText = .Thread("txtSelector").DataValue("Text") & "{" & vTempData.GetAllDataValue(" ") & "}"
                End With

                '検索対象がセレクタなら
                If vConditionData.Thread("chkCssSelector").DataValue("Checked") = Boolean.TrueString Then

                    '一致した場合
                    If SearchString(vTargetText, vConditionData) Then
                        vFind = True
                    End If
                End If
            ' A TopType node builds no text, so it never matches and leaves the target string
            ' empty.
            ElseIf .Exists("TopType") Then
            ElseIf .Exists("CommentType") Then
                vTargetText = .Thread("CommentType").Thread("txtComment").DataValue("Text")
                '検索対象がコメントなら
                If vConditionData.Thread("chkCssComment").DataValue("Checked") = Boolean.TrueString Then
                    '一致した場合
                    If SearchString(vTargetText, vConditionData) Then
                        vFind = True
                    End If
                End If
            ElseIf .Exists("AtRuleType") Then
                vTargetText = .Thread("AtRuleType").Thread("txtAtRule").DataValue("Text")
                '検索対象がAtRuleなら
                If vConditionData.Thread("chkCssAtRule").DataValue("Checked") = Boolean.TrueString Then
                    '一致した場合
                    If SearchString(vTargetText, vConditionData) Then
                        vFind = True
                    End If
                End If
            ElseIf .Exists("ExclusionType") Then
                vTargetText = .Thread("ExclusionType").Thread("txtExclusion").DataValue("Text")
                '検索対象が解釈除外文字列なら
                If vConditionData.Thread("chkCssExclusion").DataValue("Checked") = Boolean.TrueString Then
                    '一致した場合
                    If SearchString(vTargetText, vConditionData) Then
                        vFind = True
                    End If
                End If
            End If
        End With

        ' The built text is stored whenever vDirect is set, even when the node did not match or
        ' its checkbox was off.
        If vDirect Then
            mTargetString = vTargetText
        End If

        Return vFind
    End Function
End Class
