''' <summary>
''' A dialog for editing attributes of markup or CSS data. It holds no editing logic itself: the
''' constructor chooses an attribute-editor object from the main form's source-type text, and every
''' button, menu item and text-change handler forwards to that object. Each handler except the
''' list-selection handler catches exceptions and passes them to ErrorMessage. The constructor needs
''' a non-null main form because it reads that form's ToolStripSourceType. FormClosed reads the same
''' text to decide which handlers to remove, then clears all three fields, so the form is not reused
''' after closing.
''' </summary>
Public Class FormAttributeEditor

    ''' <summary>
    ''' The object every command is forwarded to. It is created in the constructor and can be
    ''' swapped through AppAttributeEditor.
    ''' </summary>
    Private mAppAttributeEditor As AppAttributeEditorInterface

    Private mFormMain As FormMarkupMain
    Private mApp As AppApplicationInterface

    Public WriteOnly Property FormMain As FormMarkupMain
        Set(value As FormMarkupMain)
            mFormMain = value
        End Set
    End Property

    Public Property AppAttributeEditor As AppAttributeEditorInterface
        Get
            Return mAppAttributeEditor
        End Get
        Set(value As AppAttributeEditorInterface)
            mAppAttributeEditor = value
        End Set
    End Property


    Public Sub New(vForm As FormMarkupMain, vTopNode As MarkupTreeLib.BelvoRo.VB.DataClass, vApp As AppApplicationInterface, vAppProperty As AppPropertyInterface)

        '通常のコード。
        InitializeComponent()
        ' Mono sizes a ToolStripTextBox to its text (1 px while empty), so the designed widths
        ' are kept as minimums.
        txtTargetString.TextBox.MinimumSize = New Size(200, 0)
        txtTargetLevel.TextBox.MinimumSize = New Size(100, 0)
        mFormMain = vForm
        mApp = vApp
        ' Only the exact text "Markup" selects the markup editor and the "タグを変更" caption. Any
        ' other text, including an empty one, selects the CSS editor and the selector caption.
        If mFormMain.ToolStripSourceType.Text = "Markup" Then
            mAppAttributeEditor = New AppMarkupAttributeEditorClass(Me, vTopNode, vApp, vAppProperty)
            mnuUpdateIdent.Text = "タグを変更"
        Else
            mAppAttributeEditor = New AppCssAttributeEditorClass(Me, vTopNode, vApp, vAppProperty)
            mnuUpdateIdent.Text = "セレクタを変更"
        End If
        ' The editor gets the same main form and top node through its properties as well as
        ' through its constructor arguments.
        With mAppAttributeEditor
            .FormMain = mFormMain
            .TopNode = vTopNode
        End With

    End Sub

    Private Sub FormAttributeEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A 150-pixel minimum on both panels keeps the splitter from collapsing either the list
        ' side or the property side.
        With SplitContainer1
            .Panel1MinSize = 150
            .Panel2MinSize = 150
        End With
        Dim fs As New AppFontSettingClass
        fs.SetFont(Me)

    End Sub

    Private Sub FormAttributeEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            '子コントロール編集中なら処理を抜けます。
            If grdMarkupProperty.EditingControl IsNot Nothing OrElse grdCssProperty.EditingControl IsNot Nothing Then Exit Sub
            txtTargetString.Focus()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub


    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Hide()
            'フォームをクローズする場合Closeメソッドを呼ぶ。Hideとは結構違う。
            Me.Close()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This manual refresh rebuilds the list whether or not incremental search is on.
    ''' </summary>
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        Try
            mAppAttributeEditor.UpdateIdentList()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub txtTarget_TextChanged(sender As Object, e As EventArgs) Handles txtTargetString.TextChanged
        Try
            ' With chkIncremental off, typing does not rebuild the list, and the user refreshes it
            ' with ToolStripButton2.
            If chkIncremental.Checked = True Then
                mAppAttributeEditor.UpdateIdentList()
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub


    Private Sub txtTargetLevel_TextChanged(sender As Object, e As EventArgs) Handles txtTargetLevel.TextChanged
        Try
            If chkIncremental.Checked = True Then
                mAppAttributeEditor.UpdateIdentList()
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub


    Private Sub mnuClearAttribute_Click(sender As Object, e As EventArgs) Handles mnuClearAttribute.Click
        Try
            ' Each editing command first moves focus to lstIdent, away from the property grids,
            ' before the editor runs.
            lstIdent.Focus()
            mAppAttributeEditor.ClearAttribute()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

    Private Sub mnuDeleteAttribute_Click(sender As Object, e As EventArgs) Handles mnuDeleteAttribute.Click
        Try
            lstIdent.Focus()
            mAppAttributeEditor.DeleteAttribute()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

    Private Sub mnuUpdateAttribute_Click(sender As Object, e As EventArgs) Handles mnuUpdateAttribute.Click
        Try
            lstIdent.Focus()
            mAppAttributeEditor.UpdateAttribute()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

    Private Sub mnuUpdateAttributeAddValue_Click(sender As Object, e As EventArgs) Handles mnuUpdateAttributeAddValue.Click
        Try
            lstIdent.Focus()
            mAppAttributeEditor.UpdateAttributeAddValue()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

    Private Sub mnuUpdateAttributePartialDelete_Click(sender As Object, e As EventArgs) Handles mnuUpdateAttributePartialDelete.Click
        Try
            lstIdent.Focus()
            mAppAttributeEditor.UpdateAttributePartialDelete()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub


    Private Sub mnuUpdateTag_Click(sender As Object, e As EventArgs) Handles mnuUpdateIdent.Click
        Try
            lstIdent.Focus()
            mAppAttributeEditor.UpdateIdent()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub lstIdent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstIdent.SelectedIndexChanged
        ' List rows are zero-based while WorkData.Thread is read from 1, so the row at index 2
        ' loads Thread(3). A SelectedIndex of -1 skips loading, but the context menu is still
        ' rebuilt with -1.
        If chkChangeProperty.Checked = True AndAlso lstIdent.SelectedIndex <> -1 Then
            'リストボックスの選択が変わったら、プロパティに反映させます.
            mAppAttributeEditor.Ctrl.LoadControl(mAppAttributeEditor.WorkData.Thread(lstIdent.SelectedIndex + 1).DataReference("Ref") _
                                                     , Me.SplitContainer1.Panel2.Controls)
        End If
        mAppAttributeEditor.CreateContextMenuTagList(lstIdent.SelectedIndex)
    End Sub


    Private Sub grdMarkupProperty_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles grdMarkupProperty.RowsAdded
        Try
            ' Only a three-column grid is filled. A new row gets empty strings in its first two
            ' cells and False in the third, so none of them starts as Nothing.
            If grdMarkupProperty.ColumnCount = 3 Then
                grdMarkupProperty.Item(0, e.RowIndex).Value = ""
                grdMarkupProperty.Item(1, e.RowIndex).Value = ""
                grdMarkupProperty.Item(2, e.RowIndex).Value = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

    Private Sub grdCssProperty_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles grdCssProperty.RowsAdded
        Try
            ' This is the same default filling as for the markup grid.
            If grdCssProperty.ColumnCount = 3 Then
                grdCssProperty.Item(0, e.RowIndex).Value = ""
                grdCssProperty.Item(1, e.RowIndex).Value = ""
                grdCssProperty.Item(2, e.RowIndex).Value = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub


    Private Sub FormAttributeEditor_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' This branch must match the constructor's choice: "Markup" detaches txtTag and the markup
        ' grid, and any other text detaches txtSelector and the CSS grid.
        If mFormMain.ToolStripSourceType.Text = "Markup" Then
            mApp.IdentTextRemoveHandler(txtTag)
            mApp.PropertyClass.GridPropertyRemoveHandler(grdMarkupProperty)
        Else
            mApp.IdentTextRemoveHandler(txtSelector)
            mApp.PropertyClass.GridPropertyRemoveHandler(grdCssProperty)
        End If
        ' After these references are cleared, the form can no longer forward commands to the
        ' editor, the main form or the application.
        mAppAttributeEditor = Nothing
        mFormMain = Nothing
        mApp = Nothing

    End Sub
End Class
