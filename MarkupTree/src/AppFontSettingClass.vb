' Reads per-area font settings from the global configuration once, at construction, and applies
' them to forms, the incremental search list and context menus. The constructor captures one
' settings subtree, and FontName and FontSize look up a named area inside it. When the subtree is
' absent they fall back to the recommended font name and size 9. SetFont first walks the whole
' control tree with one base font through SetFontAllControl. On the main form it then overrides
' chosen controls, so those overrides must stay after the walk.
Imports MarkupTree.ModuleMain
Imports MarkupTreeLib.BelvoRo.VB

Public Class AppFontSettingClass
    ''' <summary>
    ''' Holds the settings subtree for all areas. It stays Nothing when the path is missing or
    ''' reading it throws, and every lookup then uses the defaults.
    ''' </summary>
    Private mFontSet As DataClass = Nothing
    Public Sub New()
        ' Any exception while reading is swallowed, so a broken configuration only leads to
        ' default fonts and never to a failed construction.
        Try
            If gConfig.ExistsOfPath("\Home\HomeType\livFont\ListViewItem\") Then
                mFontSet = gConfig.Thread("Home").Thread("HomeType").Thread("livFont").Thread("ListViewItem")
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Function FontName(ByVal vName As String) As String
        If mFontSet Is Nothing Then
            FontName = gFontClass.GetRecommendFontName
        Else
            FontName = mFontSet.Thread(vName).Thread("SubItem").DataValue("TargetFontName")
        End If
    End Function
    ''' <summary>
    ''' The size is kept as text and callers convert it with CSng, which throws if the stored text
    ''' is not a number, for example an empty TargetFontSize.
    ''' </summary>
    Private Function FontSize(ByVal vName As String) As String
        If mFontSet Is Nothing Then
            FontSize = "9"
        Else
            FontSize = mFontSet.Thread(vName).Thread("SubItem").DataValue("TargetFontSize")
        End If
    End Function
    Public Sub SetFont(ByVal vForm As Form)
        If TypeOf vForm Is FormMarkupMain Then
            With CType(vForm, FormMarkupMain)
                ' The base font goes to every reachable control first, and the lines below then
                ' replace it on the tree, grids and text boxes; moving this call after them would
                ' undo those settings.
                SetFontAllControl(New Font(FontName("メイン画面の基本"), CSng(FontSize("メイン画面の基本"))), vForm.Controls)
                With .TreeView1
                    .Font = New Font(FontName("メイン画面のツリー"), CSng(FontSize("メイン画面のツリー")))
                    ' Row height never drops below 18. A taller font sets it to its line height
                    ' rounded by CInt, so 20.6 gives 21.
                    If .Font.GetHeight <= 18 Then
                        .ItemHeight = 18
                    Else
                        .ItemHeight = CInt(.Font.GetHeight)
                    End If
                End With
                .grdMarkupProperty.Font = New Font(FontName("メイン画面のグリッド"), CSng(FontSize("メイン画面のグリッド")))
                .grdCssProperty.Font = New Font(FontName("メイン画面のグリッド"), CSng(FontSize("メイン画面のグリッド")))
                .txtTag.Font = New Font(FontName("メイン画面のグリッド"), CSng(FontSize("メイン画面のグリッド")))
                .txtSelector.Font = New Font(FontName("メイン画面のグリッド"), CSng(FontSize("メイン画面のグリッド")))
                ' These heights are read after the font change, so each panel is sized to its text
                ' box under the new font, plus 8 pixels.
                .PanelTag.Height = .txtTag.Height + 8
                .PanelSelector.Height = .txtSelector.Height + 8
                .txtComment.Font = New Font(FontName("メイン画面のテキストボックス"), CSng(FontSize("メイン画面のテキストボックス")))
                .txtText.Font = New Font(FontName("メイン画面のテキストボックス"), CSng(FontSize("メイン画面のテキストボックス")))
                .txtScript.Font = New Font(FontName("メイン画面のテキストボックス"), CSng(FontSize("メイン画面のテキストボックス")))
                .txtInnerScript.Font = New Font(FontName("メイン画面のテキストボックス"), CSng(FontSize("メイン画面のテキストボックス")))
                .txtConditionalSection.Font = New Font(FontName("メイン画面のテキストボックス"), CSng(FontSize("メイン画面のテキストボックス")))
                .txtAtRule.Font = New Font(FontName("メイン画面のテキストボックス"), CSng(FontSize("メイン画面のテキストボックス")))
                .txtStyle.Font = New Font(FontName("メイン画面のテキストボックス"), CSng(FontSize("メイン画面のテキストボックス")))
                .txtExclusion.Font = New Font(FontName("メイン画面のテキストボックス"), CSng(FontSize("メイン画面のテキストボックス")))
                .txtQuestion.Font = New Font(FontName("メイン画面のテキストボックス"), CSng(FontSize("メイン画面のテキストボックス")))
                .txtExclamation.Font = New Font(FontName("メイン画面のテキストボックス"), CSng(FontSize("メイン画面のテキストボックス")))
            End With
        Else
            ' Forms other than the main form get one font on every reachable control, with no
            ' per-control overrides.
            SetFontAllControl(New Font(FontName("基本"), CSng(FontSize("基本"))), vForm.Controls)
        End If
    End Sub
    Public Sub SetIncrementalSearchFont(ByVal vForm As FormIncrementalSearch)
        vForm.lstWords.Font = New Font(FontName("インクリメンタルサーチ画面"), CSng(FontSize("インクリメンタルサーチ画面")))
    End Sub
    Public Function GetContextMenuFont() As Font
        ' A new Font is built from the context-menu setting on each call.
        GetContextMenuFont = New Font(FontName("コンテキストメニュー"), CSng(FontSize("コンテキストメニュー")))
    End Function
    ''' <summary>
    ''' Walks a control collection depth-first and gives vFont to the listed control types. The
    ''' first matching ElseIf branch decides what happens to a control. Types not listed, such as
    ''' Button, keep their font, and their children are not visited.
    ''' </summary>
    Public Sub SetFontAllControl(ByVal vFont As Font, ByVal vContainer As Control.ControlCollection)
        Dim wControl As Control
        For Each wControl In vContainer
            If TypeOf wControl Is Panel Or TypeOf wControl Is SplitterPanel Or TypeOf wControl Is GroupBox Then
                wControl.Font = vFont
                SetFontAllControl(vFont, wControl.Controls)
            ElseIf TypeOf wControl Is SplitContainer Then
                wControl.Font = vFont
                SetFontAllControl(vFont, wControl.Controls)
            ElseIf TypeOf wControl Is ToolStrip Then
                wControl.Font = vFont
                SetFontAllControl(vFont, wControl.Controls)
            ElseIf TypeOf wControl Is MenuStrip Then
                wControl.Font = vFont
                SetFontAllControl(vFont, wControl.Controls)
            ElseIf TypeOf wControl Is TabControl Then
                If TypeOf wControl Is TabControl Then
                    ' The TabControl and its TabPage objects keep their own fonts; only the
                    ' controls on each page are visited.
                    For Each wTabPage As TabPage In CType(wControl, TabControl).TabPages
                        SetFontAllControl(vFont, wTabPage.Controls)
                    Next
                End If
            ElseIf TypeOf wControl Is TreeView Then
                With CType(wControl, TreeView)
                    .Font = vFont
                    ' This applies the same 18-pixel minimum as SetFont, so trees reached by the
                    ' walk follow the same row-height rule as the main tree.
                    If wControl.Font.GetHeight <= 18 Then
                        .ItemHeight = 18
                    Else
                        .ItemHeight = CInt(wControl.Font.GetHeight)
                    End If
                End With
            ElseIf TypeOf wControl Is DataGridView Then
                wControl.Font = vFont
            ElseIf TypeOf wControl Is TextBox Then
                wControl.Font = vFont
            ElseIf TypeOf wControl Is ComboBox Then
                wControl.Font = vFont
            ElseIf TypeOf wControl Is ListBox Then
                wControl.Font = vFont
            ElseIf TypeOf wControl Is CheckBox Then
                wControl.Font = vFont
            ElseIf TypeOf wControl Is Label Then
                wControl.Font = vFont
            ElseIf TypeOf wControl Is RadioButton Then
                wControl.Font = vFont
            ElseIf TypeOf wControl Is ListView Then
                wControl.Font = vFont
            End If
        Next
    End Sub
End Class
