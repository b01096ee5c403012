' An abstract base for property grids that edit key/data pairs in columns 0 and 1, with a
' True/False flag in column 2. It supplies the shared editing behaviour: row and column sizing
' during edits, Enter to begin editing, Tab/Enter navigation out of the editing textbox, a copy
' cursor for file drags, and clipboard cut, copy, delete and paste. Subclasses build the cell and
' row-header menus, handle mouse and drop events, and attach the shared handlers through
' GridPropertyAddHandlerCommon. CellEdit writes clipboard text as CR LF-ended lines of
' tab-separated cells, which is the format CellPaste splits. mMultiLineEdit carries a one-edit
' request from CellBeginEdit to CellEndEdit, which clears it.
Option Strict On

Imports MarkupTreeLib.BelvoRo
Imports System.Text
Imports System.Windows.Forms.DataGridView
Imports System.Text.RegularExpressions

Public MustInherit Class AppBasePropertyClass
    Implements AppPropertyInterface, IDisposable

    ''' <summary>
    ''' Because this field is WithEvents, CellEndEdit is wired through Handles on whichever grid the
    ''' field holds; the other handlers are added per grid by GridPropertyAddHandlerCommon.
    ''' </summary>
    Protected WithEvents mGridProperty As DataGridView
    Protected mGridViewTextBox As DataGridViewTextBoxEditingControl
    Protected mFormIncrementalSearch As FormIncrementalSearch
    Protected mClickColumnIndex As Integer
    Protected mClickRowIndex As Integer
    Protected mForm As FormMarkupMain
    Protected mApp As AppApplicationInterface
    ''' <summary>
    ''' When True, the next CellBeginEdit on a value without CR LF still turns on wrapping and grows
    ''' the row; CellEndEdit resets it to False, so it lasts for one edit only.
    ''' </summary>
    Protected mMultiLineEdit As Boolean
    Protected mWordData As MarkupTreeLib.BelvoRo.VB.DataClass

    Public Sub New(ByRef vForm As FormMarkupMain,
                   ByVal vGridProperty As DataGridView,
                   ByVal vFormIncrementalSearch As FormIncrementalSearch,
                   ByVal vApp As AppApplicationInterface)
        ' The constructor only stores references; apart from the Handles-bound CellEndEdit, no
        ' grid handlers are attached until GridPropertyAddHandlerCommon runs.
        mForm = vForm
        mGridProperty = vGridProperty
        mFormIncrementalSearch = vFormIncrementalSearch
        mApp = vApp
    End Sub

    Public ReadOnly Property FormIncrementalSearch As FormIncrementalSearch
        Get
            Return mFormIncrementalSearch
        End Get
    End Property

    Public Property GridProperty As DataGridView Implements AppPropertyInterface.GridProperty
        Get
            Return mGridProperty
        End Get
        Set(ByVal vValue As DataGridView)
            ' Assigning a WithEvents field moves the CellEndEdit handler to the new grid, but
            ' handlers added by GridPropertyAddHandlerCommon stay on the old grid until
            ' GridPropertyRemoveHandlerCommon is called with it.
            mGridProperty = vValue
        End Set
    End Property

    Public MustOverride Sub MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Implements AppPropertyInterface.MouseDown
    Public MustOverride Sub DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Implements AppPropertyInterface.DragDrop
    Public MustOverride Sub GridPropertyAddHandler(ByVal vGridView As DataGridView) Implements AppPropertyInterface.GridPropertyAddHandler
    Public MustOverride Sub GridPropertyRemoveHandler(ByVal vGridView As DataGridView) Implements AppPropertyInterface.GridPropertyRemoveHandler
    Protected Sub GridPropertyAddHandlerCommon(ByVal vGridView As DataGridView)
        ' Each call adds another delegate, so calling this twice for one grid makes every handler
        ' fire twice; GridPropertyRemoveHandlerCommon removes one set per call.
        AddHandler vGridView.CellBeginEdit, AddressOf CellBeginEdit
        AddHandler vGridView.DragEnter, AddressOf DragEnter
        AddHandler vGridView.KeyDown, AddressOf KeyDown
        AddHandler vGridView.SelectionChanged, AddressOf SelectionChanged
    End Sub

    Protected Sub GridPropertyRemoveHandlerCommon(ByVal vGridView As DataGridView)
        RemoveHandler vGridView.CellBeginEdit, AddressOf CellBeginEdit
        RemoveHandler vGridView.DragEnter, AddressOf DragEnter
        RemoveHandler vGridView.KeyDown, AddressOf KeyDown
        RemoveHandler vGridView.SelectionChanged, AddressOf SelectionChanged
    End Sub

    Private Sub SelectionChanged(sender As Object, e As EventArgs)
        Try
            ' While mForm.UpdateGrid is True the selection events are ignored, so no menu is
            ' rebuilt in the middle of a grid update.
            If mForm.UpdateGrid Then
                Return
            End If

            ' Only the first selected cell decides the menu; the mouse arguments are passed as
            ' Nothing, so both menu builders must accept a null e.
            If mGridProperty.SelectedCells.Count > 0 Then
                ' If the first cell's whole row is selected, the selection came from the row
                ' header rather than from a cell.
                If mGridProperty.Rows(mGridProperty.SelectedCells(0).RowIndex).Selected Then
                    'セルではなく、行全体が選択されている
                    CreateRowHeaderMenu(Nothing, mGridProperty.SelectedCells(0).ColumnIndex, mGridProperty.SelectedCells(0).RowIndex)
                Else
                    CreateCellMenu(Nothing, mGridProperty.SelectedCells(0).ColumnIndex, mGridProperty.SelectedCells(0).RowIndex)
                End If
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Public MustOverride Sub CreateCellMenu(ByVal e As MouseEventArgs, ByVal vColumnIndex As Integer, vRowIndex As Integer) Implements AppPropertyInterface.CreateCellMenu
    Public MustOverride Sub CreateRowHeaderMenu(ByVal e As MouseEventArgs, ByVal vColumnIndex As Integer, vRowIndex As Integer) Implements AppPropertyInterface.CreateRowHeaderMenu

    ''' <summary>
    ''' Used by CellEdit: eCut and eCopy write the clipboard, while eCut and eDelete clear the
    ''' selected cells.
    ''' </summary>
    Protected Enum enumEditMode
        eCut
        eCopy
        eDelete
    End Enum

    Public Sub CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Implements AppPropertyInterface.CellBeginEdit
        ' The context menu is detached for the length of the edit; CellEndEdit later calls
        ' SelectionChanged, which runs the menu builders again.
        mGridProperty.ContextMenuStrip = Nothing
        If mGridProperty.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing AndAlso
           Regex.Match(CType(mGridProperty.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, String), "\r\n").Success Then
            '改行がある
            If mGridProperty.Rows(e.RowIndex).Height < 100 Then
                ' A value containing CR LF gets at least 100 pixels of height, so a 22-pixel row
                ' becomes 100 while a 140-pixel row is left as it is.
                mGridProperty.Rows(e.RowIndex).Height = 100
            End If
        Else
            If mMultiLineEdit Then
                mGridProperty.Rows(e.RowIndex).DefaultCellStyle.WrapMode = DataGridViewTriState.True
                If mGridProperty.Rows(e.RowIndex).Height < 100 Then
                    mGridProperty.Rows(e.RowIndex).Height = 100
                End If
            Else
                mGridProperty.Rows(e.RowIndex).DefaultCellStyle.WrapMode = DataGridViewTriState.False
            End If
        End If

        ' Column 0 grows by half on every edit start, for example 120 to 180; CellEndEdit's
        ' AutoResizeColumns shrinks it back to fit the content.
        If e.ColumnIndex = 0 Then
            'キーの編集中
            mGridProperty.Columns(e.ColumnIndex).Width = CInt(mGridProperty.Columns(e.ColumnIndex).Width * 1.5)
        ElseIf e.ColumnIndex = 1 Then
            'データの編集中
            Dim lWidth As Integer = 0
            ' Column 1 gets the grid width left after the row header and columns 0 and 2, for
            ' example 600 - 40 - (120 + 50) = 390, and 200 when that result is negative.
            For i As Integer = 0 To 2
                If i <> e.ColumnIndex Then
                    lWidth += mGridProperty.Columns(i).Width
                End If
            Next
            lWidth = mGridProperty.Width - mGridProperty.RowHeadersWidth - lWidth
            If lWidth < 0 Then
                lWidth = 200
            End If
            mGridProperty.Columns(e.ColumnIndex).Width = lWidth
        End If

    End Sub

    Private Sub mGridProperty_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles mGridProperty.CellEndEdit
        Try
            If mGridProperty.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing AndAlso
               Regex.Match(CType(mGridProperty.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, String), "\r\n").Success Then
                ' Wrapping stays on after the edit only when the committed value contains CR LF.
                mGridProperty.Rows(e.RowIndex).DefaultCellStyle.WrapMode = DataGridViewTriState.True
            Else
                mGridProperty.Rows(e.RowIndex).DefaultCellStyle.WrapMode = DataGridViewTriState.False
            End If
            mMultiLineEdit = False

            If e.ColumnIndex = 1 Then
                'データの編集中
                mGridProperty.FirstDisplayedScrollingColumnIndex = 0
            End If
            With mGridProperty
                ' Resizing every column and row to its content undoes the temporary sizes set in
                ' CellBeginEdit.
                .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                .AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
            End With
            SelectionChanged(Nothing, Nothing)

            '検索ボックスが表示されていれば、非表示にする
            If mFormIncrementalSearch IsNot Nothing AndAlso mFormIncrementalSearch.Visible Then
                mFormIncrementalSearch.Hide()
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Public Sub DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Implements AppPropertyInterface.DragEnter
        Try
            'ファイルがドラッグされている場合はカーソルを変更
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Implements AppPropertyInterface.KeyDown
        If mGridProperty.IsCurrentCellInEditMode = False Then
            If e.KeyCode = Keys.Enter Then
                ' BeginEdit(True) starts editing the current cell with its text selected; the key
                ' is marked handled.
                mGridProperty.BeginEdit(True)
                e.Handled = True
            End If
        End If
    End Sub

    Public Sub ShowIncrementalSearch(ByVal vControl As Control, ByVal vFocusBack As Boolean)
        Dim lLoc As New Point(0, 0)
        ' The search form is placed at the control's top-left corner in screen coordinates, moved
        ' down by the control's height: a control at screen (300, 200) that is 24 high puts it at
        ' (300, 224).
        lLoc = vControl.ClientRectangle.Location
        Dim lLocPtToScreen As Point = vControl.PointToScreen(lLoc)

        mFormIncrementalSearch.Show()
        lLocPtToScreen.Y = lLocPtToScreen.Y + vControl.Height
        mFormIncrementalSearch.Location = lLocPtToScreen
        mFormIncrementalSearch.TopMost = True

        ' With vFocusBack, vControl must be a TextBox or the CType casts throw; the selection is
        ' saved before Focus and written back afterwards.
        If vFocusBack = True Then
            Dim lSelPosition As Integer = CType(vControl, TextBox).SelectionStart
            Dim lSelLength As Integer = CType(vControl, TextBox).SelectionLength
            vControl.Focus()
            CType(vControl, TextBox).SelectionStart = lSelPosition
            CType(vControl, TextBox).SelectionLength = lSelLength
        End If
    End Sub

    Protected Sub CellEdit(vEditMode As enumEditMode)
        Dim lData As New VB.DataClass
        Dim lBuf As New StringBuilder

#Region "選択範囲をクリップボードにコピー"
        ' Each selected cell's value is recorded under its row index, then under its column index,
        ' before any clearing, so a cut still copies the original values.
        For Each lSelCell As DataGridViewCell In mGridProperty.SelectedCells
            lData.CreateThread(CStr(lSelCell.RowIndex)).AddData(CStr(lSelCell.Value), CStr(lSelCell.ColumnIndex))

            If vEditMode = enumEditMode.eCut Or vEditMode = enumEditMode.eDelete Then
                'カット、削除の場合、クリップボードコピー後に削除
                Dim c As Object = mGridProperty.Columns(lSelCell.ColumnIndex)
                ' Text columns are cleared to "" and checkbox columns to False; cells in other
                ' column types keep their values.
                If TypeOf c Is System.Windows.Forms.DataGridViewTextBoxColumn Then
                    lSelCell.Value = ""
                ElseIf TypeOf c Is System.Windows.Forms.DataGridViewCheckBoxColumn Then
                    lSelCell.Value = False
                End If
            End If
        Next

        If vEditMode <> enumEditMode.eDelete Then
            ' Rows are sorted ascending by numeric key, and each row's cells by column, so the
            ' lines and cells come out in grid order whatever order SelectedCells returned them
            ' in.
            lData.Sort(VB.DataClass.eSortOrder.Ascending, VB.DataClass.eItemType.Key, VB.DataClass.eValueType.Numeric)
            With lData
                For Each lItemKey As String In .Key
                    .Thread(lItemKey).Sort(VB.DataClass.eSortOrder.Ascending, VB.DataClass.eItemType.Key, VB.DataClass.eValueType.Numeric)
                    With .Thread(lItemKey)
                        Dim lItemValueWithIndex As New VB.DataClass
                        For Each lValueKey As String In .Key
                            lItemValueWithIndex.AddData(.DataValue(lValueKey), "")
                        Next
                        ' CR LF, which CellPaste splits on (AppendLine gives LF alone on Linux).
                        lBuf.Append(lItemValueWithIndex.GetAllDataValue(vbTab) & vbCrLf)
                    End With
                Next
            End With
            Clipboard.SetText(lBuf.ToString)
        End If
#End Region

    End Sub

    ''' <summary>
    ''' Pasting needs exactly one selected cell as the anchor; every other selection count only
    ''' shows a message.
    ''' </summary>
    Protected Sub CellPaste()
        If Clipboard.ContainsText Then
            If mGridProperty.SelectedCells.Count <> 1 Then
                mApp.Msg.MessageOut("セルの貼り付けは、一つのセルを選択した状態で行ってください。", "Err", "")
                Exit Sub
            End If
            Dim lClipboard As String = Clipboard.GetText
            '末尾の改行を削除
            lClipboard = Regex.Replace(lClipboard, "\r\n$", "")
            'クリップボード全体を取得し、行ごとにスプリット
            'それぞれの行ごとに、セルの情報にて格納
            With mGridProperty.SelectedCells(0)
                Dim xSelCol As Integer = .ColumnIndex
                Dim xSelRow As Integer = .RowIndex
                Dim xColIndex As Integer = .ColumnIndex
                Dim xRowIndex As Integer = .RowIndex
                Dim lSplit As New VB.SplitClass
                With lSplit
                    .SplitD(lClipboard, vbCrLf)
                    With .Data
                        Dim xRowCount As Integer = 0
                        For Each xRow As String In .Key
                            Dim lSplitLine As New VB.SplitClass
                            lSplitLine.SplitD(.DataValue(xRow), vbTab)
                            With lSplitLine
                                With .Data
                                    Dim xColCount As Integer = 0
                                    For Each xCol As String In .Key
                                        ' Cells that would land beyond column 2 are skipped, but
                                        ' the column counter still advances.
                                        If xColIndex <= 2 Then
                                            If xColIndex = 2 Then
                                                ' Column 2 accepts only the exact text "True" or
                                                ' "False"; any other text leaves that cell unchanged
                                                ' and inserts no row.
                                                If .DataValue(xCol) = "True" Or .DataValue(xCol) = "False" Then
                                                    ' A row is inserted when the target is the grid's
                                                    ' last row or beyond, so the last row always stays
                                                    ' last. Example: with 3 rows and the anchor at (0,
                                                    ' 1), "k\tv\tTrue\r\nk2\tv2" fills row 1, then
                                                    ' inserts a row at 2 for k2 and v2.
                                                    If mGridProperty.Rows.Count - 1 <= xRowIndex Then
                                                        mGridProperty.Rows.Insert(xRowIndex, 1)
                                                    End If
                                                    mGridProperty(xColIndex, xRowIndex).Value = CBool(.DataValue(xCol))
                                                End If
                                            Else
                                                If mGridProperty.Rows.Count - 1 <= xRowIndex Then
                                                    mGridProperty.Rows.Insert(xRowIndex, 1)
                                                End If
                                                mGridProperty(xColIndex, xRowIndex).Value = .DataValue(xCol)
                                            End If
                                        End If
                                        xColIndex += 1
                                        xColCount += 1
                                    Next    'For Each xCol As String In .Key
                                End With
                            End With 'lSplitLine
                            ' Each new clipboard line starts again at the anchor's column, one row
                            ' lower.
                            xColIndex = xSelCol
                            xRowIndex += 1
                            xRowCount += 1
                        Next    'For Each xRow As String In .Key
                    End With
                End With 'lSplit
            End With
        End If
    End Sub

    Protected Sub dataGridViewTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Tab and Escape (character 27) are swallowed here so they are not typed into the cell;
        ' PreviewKeyDown does the navigation for them.
        If (e.KeyChar = ControlChars.Tab OrElse e.KeyChar = ChrW(27)) Then
            '制御文字はキャンセル
            e.Handled = True
        End If
    End Sub

    Protected Sub dataGridViewTextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)
        Try
            ' The key goes to the search form first; its return value is not used here.
            CommonKeyDownProc(e.KeyCode)
            ' Tab, or Enter without Shift, commits the edit and moves from column 0 to column 1 of
            ' the same row, or from any other column to column 0 of the next row. Shift+Enter is
            ' not handled here.
            If e.KeyCode = Keys.Tab Or (((e.Modifiers And Keys.Shift) <> Keys.Shift) AndAlso e.KeyCode = Keys.Enter) Then
                With mGridProperty
                    ' Read before EndEdit: under Mono, committing the new-row line moves the current
                    ' cell to the next new row.
                    Dim xCell As DataGridViewCell = .CurrentCell
                    .EndEdit()
                    If xCell.ColumnIndex = 0 Then
                        mGridProperty.CurrentCell = mGridProperty(xCell.ColumnIndex + 1, xCell.RowIndex)
                    Else
                        ' On the last row there is no next row, so the current cell is left where
                        ' it is.
                        If (.RowCount - 1) >= (xCell.RowIndex + 1) Then
                            mGridProperty.CurrentCell = mGridProperty(0, xCell.RowIndex + 1)
                        End If
                    End If
                End With
            ElseIf e.KeyCode = Keys.Escape Then
                ' Escape commits with EndEdit rather than cancelling, so the typed text is kept.
                mGridProperty.EndEdit()
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Public Function CommonKeyDownProc(ByVal vKeys As Keys) As Boolean Implements AppPropertyInterface.CommonKeyDownProc
        ' The call needs mFormIncrementalSearch to be set; the result comes from the search form
        ' unchanged.
        Return mFormIncrementalSearch.CommonKeyDownProc(vKeys)
    End Function

    ''' <summary>
    ''' The selected rows, read one by one, as Mono's SelectedRows leaves out a selected new row.
    ''' </summary>
    Protected Function SelectedRows() As List(Of DataGridViewRow)
        Dim xRows As New List(Of DataGridViewRow)
        ' Rows are collected in grid order, so the list is sorted by index whatever order they
        ' were selected in.
        For Each xRow As DataGridViewRow In mGridProperty.Rows
            If xRow.Selected Then xRows.Add(xRow)
        Next
        Return xRows
    End Function

    Protected Sub InsertSpaceLine()
        ' The smallest selected index is kept, so selecting rows 5 and 2 inserts the blank row at
        ' 2 and shifts the old row 2 down to 3.
        Dim xInt As Integer = 999999
        For Each lSelRow As DataGridViewRow In SelectedRows()
            If xInt > lSelRow.Index Then
                xInt = lSelRow.Index
            End If
        Next
        mGridProperty.Rows.Insert(xInt, 1)
        ' The new row gets empty key and data and a False flag, the same values CellEdit uses for
        ' cleared cells.
        mGridProperty.Rows(xInt).Cells(0).Value = ""
        mGridProperty.Rows(xInt).Cells(1).Value = ""
        mGridProperty.Rows(xInt).Cells(2).Value = False
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ''' <summary>
    ''' Each subclass supplies the parameterless Dispose; the overridable Dispose(Boolean) below
    ''' sets disposedValue to True whatever its argument.
    ''' </summary>
    Public MustOverride Sub Dispose() Implements IDisposable.Dispose

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If

        disposedValue = True
    End Sub
#End Region
End Class
