' Copies named vcommon virtual-tag blocks from the file open in the application into other HTML or
' XML files dropped onto the list. DispTag reads the open file, checks that start and end vcommon
' tags alternate, and turns each pair into a regular expression listed in lstReplaceVTag. Replace
' then goes through each target file and replaces every match of each expression with the text the
' same expression matches in the open file, which it gets from GetSourceTag. The App property must
' be set first, since these steps read mApp. Each file's outcome is written into the Result and
' Message columns of livTarget.
Option Explicit On

Imports MarkupTreeLib.BelvoRo.VB
Imports Sgry

Public Class FormVTagBatchReplace
#Region "変数"
    ''' <summary>
    ''' Gives the open file path, BOM flag, message output and write settings; it is Nothing until
    ''' App is set, so DispTag, GetSourceTag and AddFile need App set before they run.
    ''' </summary>
    Private mApp As AppApplicationInterface
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' Appオブジェクト設定
    ''' </summary>
    ''' <remarks></remarks>
    Public WriteOnly Property App() As AppApplicationInterface
        Set(ByVal value As AppApplicationInterface)
            mApp = value
        End Set
    End Property

#End Region

#Region "イベントプロシージャー"
    ''' <summary>
    ''' フォームの初期化を行います。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FormSync_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'フォームの設定
            Me.lblSyncMessage.Text = "仮想タグ一括置換処理は、処理内容が少々複雑なため、ヘルプの「仮想タグ一括置換処理」を必ずご一読ください。" _
                & "また、対象ファイルのバックアップを必ず行ってから実行してください。"
            lblReplaceVTag.Text = "置換対象仮想タグ(置換用正規表現)"
            lblTarget.Text = "置換対象ファイル" & Environment.NewLine & "以下のリストに置換対象のファイルをドロップしてください。"

            'フォント設定
            Dim lApp As New AppFontSettingClass
            lApp.SetFont(Me)

        Catch ex As Exception
            ' A failure during setup is reported through ErrorMessage instead of escaping the Load
            ' handler.
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 仮想タグ置換
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Replace()
        StatusLabel.Text = "置換開始"
        Dim lSource As String
        Dim lReplace As String
        ' Each file has its own Try, so a failure marks only that row NG and the loop goes on to
        ' the next file.
        For Each lList As ListViewItem In livTarget.Items
            Try
                '対象ファイルを読み込み、仮想タグを置換して書き戻す
                Dim lFile As New FileStreamClass
                With lFile
                    ' The folder comes from the Path subitem and the file name from the item text,
                    ' both set by AddFile.
                    Dim lFilePath As String = lList.SubItems("Path").Text & "\" & lList.Text
                    .Encoding = EncodingAnalyzer.Analyze(lFilePath)
                    .ReadToEnd(lFilePath)
                    lSource = .Data(0)

                    With lstReplaceVTag
                        ' If DispTag has not filled the list, no pattern runs and the file is
                        ' written back with its text unchanged.
                        For Each lReg As String In .Items
                            Dim lRegex As New System.Text.RegularExpressions.Regex(lReg)
                            ' The replacement is looked up in the open file again for every
                            ' pattern and every target file. If the open file no longer matches,
                            ' the replacement is an empty string and the matched blocks in the
                            ' target are removed.
                            lReplace = GetSourceTag(lReg)
                            ' Doubling each $ stops Regex.Replace from reading sequences such as
                            ' $1 in the copied block as substitutions, so the block is inserted as
                            ' written.
                            lSource = lRegex.Replace(lSource, lReplace.Replace("$", "$$"))
                        Next
                    End With

                    ' The text that was read is removed and the replaced text added in its place
                    ' before writing.
                    .Data.RemoveAt(0)
                    .Data.Add(lSource)

                    .WriteToEnd(lFilePath, False)
                    lList.SubItems("Result").Text = "OK"
                    lList.SubItems("Message").Text = "完了"
                End With
            Catch ex As Exception
                ' The exception message is shown in the row's Message column.
                lList.SubItems("Result").Text = "NG"
                lList.SubItems("Message").Text = ex.Message
            End Try
        Next
        StatusLabel.Text = "置換終了"
    End Sub

    ''' <summary>
    ''' 対象ファイルのタグをListBoxに表示する
    ''' </summary>
    ''' <remarks></remarks>
    Public Function DispTag() As Boolean
        Dim lData As New DataClass
        Dim lFile As New FileStreamClass
        With lFile
            .Encoding = Sgry.EncodingAnalyzer.Analyze(mApp.OpenFilePath, mApp.Bom)
            .ReadToEnd(mApp.OpenFilePath)

            ' The name attribute is required. A start tag without it does not match, so its end
            ' tag is left unpaired and fails the alternation check.
            ' The virtual-tag word (default "#tag") is the one the selected write setting names.
            Dim lVTag As String = System.Text.RegularExpressions.Regex.Escape(CType(mApp, AppMarkupApplicationClass).GetWriteSetting.Thread("txtVirtualTag").DataValue("Text"))
            ' Group 1 captures the name value, and the lazy .+?> ends the match at the first >
            ' after the name.
            Dim lReg As String = "<!--" & lVTag & "(?:\s+)vcommon(?:\s+)name=""(.+?)"".+?>"
            Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(.Data(0), lReg, System.Text.RegularExpressions.RegexOptions.Compiled)
            Do While m.Success
                ' Each match text is stored together with its character offset as a string.
                lData.AddData(m.Groups(0).ToString, m.Groups(0).Index.ToString)
                m = m.NextMatch()
            Loop
            ' Unlike the start tag, the end tag takes no attribute and allows optional whitespace
            ' before -->.
            Dim lEndVcommon As String = "<!--" & lVTag & "(?:\s+)/vcommon(?:\s*)-->"
            m = System.Text.RegularExpressions.Regex.Match(.Data(0), lEndVcommon, System.Text.RegularExpressions.RegexOptions.Compiled)
            Do While m.Success
                lData.AddData(m.Groups(0).ToString, m.Groups(0).Index.ToString)
                m = m.NextMatch()
            Loop

            lstReplaceVTag.Items.Clear()
            Dim lCount As Integer = 0
            Dim lTmp As String = ""
            With lData
                ' After sorting, the entries are walked in key order and must alternate start,
                ' end, start, end. Because i counts entries from 1, odd positions must be start
                ' tags and even positions end tags.
                .Sort()
                Dim i As Integer = 1
                For Each lKey As String In .Key
                    '開始タグが入れ子になっているかのチェック
                    If System.Text.RegularExpressions.Regex.Match(.DataValue(lKey), lReg, System.Text.RegularExpressions.RegexOptions.Compiled).Success Then
                        ' A start tag at an even position means the previous start was never
                        ' closed: for start, start, the second start has i = 2.
                        If i Mod 2 = 0 Then
                            ' On failure the execute button is disabled and False is returned,
                            ' leaving the pattern list empty.
                            btnExec.Enabled = False
                            mApp.Msg.MessageOut("仮想タグ「vcommon」が入れ子になっているか、タグの関係が正しくありません。" & Environment.NewLine _
                                    & "また、name属性を必ず記述してください。" & Environment.NewLine & "使用方法はヘルプの「仮想タグ一括置換処理」に記載されています。", "Err")
                            Return False
                        End If
                    End If

                    '終了タグが入れ子になっているかのチェック
                    If System.Text.RegularExpressions.Regex.Match(.DataValue(lKey), lEndVcommon, System.Text.RegularExpressions.RegexOptions.Compiled).Success Then
                        ' An end tag at an odd position has no open start before it: a leading end
                        ' tag has i = 1.
                        If i Mod 2 = 1 Then
                            btnExec.Enabled = False
                            mApp.Msg.MessageOut("仮想タグ「vcommon」が入れ子になっているか、タグの関係が正しくありません。" & Environment.NewLine _
                                    & "また、name属性を必ず記述してください。" & Environment.NewLine & "使用方法はヘルプの「仮想タグ一括置換処理」に記載されています。", "Err")
                            Return False
                        End If

                    End If
                    i += 1
                Next
                '最後の開始タグに対応する終了タグがあるかのチェック
                If i Mod 2 = 0 Then
                    btnExec.Enabled = False
                    mApp.Msg.MessageOut("仮想タグ「vcommon」が入れ子になっているか、タグの関係が正しくありません。" & Environment.NewLine _
                            & "また、name属性を必ず記述してください。" & Environment.NewLine & "使用方法はヘルプの「仮想タグ一括置換処理」に記載されています。", "Err")
                    Return False
                End If
                ' Entries are taken in pairs: the first of each pair is held in lTmp and the
                ' second completes the pattern.
                For Each lKey As String In .Key
                    '開始と終了タグはペアにして登録する
                    If lCount = 1 Then
                        ' Escaped start tag, then a lazy run of any characters including newlines,
                        ' then the escaped end tag. This matches from the named start tag to the
                        ' nearest following end tag. For example, <!--#tag vcommon
                        ' name="a"-->…<!--#tag /vcommon--> gives one pattern for block a.
                        lstReplaceVTag.Items.Add(lTmp & "(?:(?:.|\n)+?)" & System.Text.RegularExpressions.Regex.Escape(.DataValue(lKey)))
                        lCount = 0
                    Else
                        lTmp = System.Text.RegularExpressions.Regex.Escape(.DataValue(lKey))
                        lCount += 1
                    End If
                Next
            End With
        End With
        Return True
    End Function

    ''' <summary>
    ''' 正規表現にマッチする置換元タグを取得します。
    ''' </summary>
    ''' <param name="vReg">置換対象の仮想タグに使用されている正規表現</param>
    ''' <returns>置換対象の仮想タグ</returns>
    ''' <remarks></remarks>
    Private Function GetSourceTag(ByVal vReg As String) As String
        Dim lData As String = ""
        Dim lFileStream As New FileStreamClass
        Dim lReturn As String = ""

        With lFileStream
            .Encoding = EncodingAnalyzer.Analyze(mApp.OpenFilePath)
            .ReadToEnd(mApp.OpenFilePath)
            lData = .Data(0)
        End With

        ' An empty open file yields an empty replacement.
        If lData.Length = 0 Then
            Return ""
        End If
        ' Wrapping vReg in parentheses makes group 1 the whole match, which is the full block
        ' including its start and end tags. Only the first match in the file is used.
        Dim lMatch As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(lData, "(" & vReg & ")")
        If lMatch.Success Then
            With lMatch.Groups
                If .Count >= 2 Then
                    lReturn = .Item(1).Value
                End If
            End With
        End If

        ' Stays an empty string when nothing matches.
        Return lReturn
    End Function

    ''' <summary>
    ''' 閉じるボタン押下時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

            ' After closing, the global gFormVTagBatchReplace reference is cleared.
            gFormVTagBatchReplace = Nothing
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 置換対象リストへのドロップ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub livTarget_DragDrop(sender As Object, e As DragEventArgs) Handles livTarget.DragDrop
        Try
            Dim lFiles() As String = e.Data.GetData(DataFormats.FileDrop, False)
            For Each lPath In lFiles
                '拡張子が htm , html , xml ではない場合、追加しない
                If System.IO.Path.GetExtension(lPath).ToUpper = ".HTM" _
                    Or System.IO.Path.GetExtension(lPath).ToUpper = ".HTML" _
                    Or System.IO.Path.GetExtension(lPath).ToUpper = ".XML" Then
                    ' ToUpper makes the extension test case-insensitive, so a file ending in .Html
                    ' is accepted.
                    AddFile(lPath)
                End If
            Next
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 置換対象のファイルを置換対象リストに追加します。
    ''' </summary>
    ''' <param name="vFilePath">ファイルのパス</param>
    ''' <remarks></remarks>
    Private Sub AddFile(ByVal vFilePath As String)
        Try
            With livTarget
                'すでにリストにパスが登録されている場合、処理を終了する
                If .Items.ContainsKey(vFilePath) Then Return
                ' A path equal to the open file's path is skipped, so Replace does not rewrite the
                ' file the blocks are read from.
                If mApp.OpenFilePath = vFilePath Then Return

                ' The item Name is the full path that ContainsKey checks. The subitem names Path,
                ' Result and Message are the keys Replace uses.
                With .Items.Add(System.IO.Path.GetFileName(vFilePath))
                    .Name = vFilePath
                    .SubItems.Add(System.IO.Path.GetDirectoryName(vFilePath)).Name = "Path"
                    .SubItems.Add("").Name = "Result"
                    .SubItems.Add("").Name = "Message"
                End With
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 置換対象リストへのドラッグ処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub livTarget_DragEnter(sender As Object, e As DragEventArgs) Handles livTarget.DragEnter
        Try
            ' Only file drops get the copy effect; other dragged data is refused.
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 置換実行ボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub btnExec_Click(sender As Object, e As EventArgs) Handles btnExec.Click
        ' Uses whatever patterns DispTag last placed in lstReplaceVTag.
        Replace()
    End Sub

    ''' <summary>
    ''' 置換対象のファイルの削除処理
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub livTarget_KeyUp(sender As Object, e As KeyEventArgs) Handles livTarget.KeyUp
        Try
            ' The Delete key removes the selected rows; any error is ignored.
            If e.KeyCode = Keys.Delete Then
                With livTarget
                    For Each lItem As ListViewItem In .SelectedItems
                        .Items.Remove(lItem)
                    Next
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 「置換対象をクリア」ボタン押下
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub btnTargetClear_Click(sender As Object, e As EventArgs) Handles btnTargetClear.Click
        Try
            ' Removes every target row; any error is ignored.
            livTarget.Items.Clear()
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
