''' <summary>
''' Saves the values of named controls into a DataClass and loads them back. The layout is
''' vData(group name)(control name).DataValue(property), e.g. ("HomeType")("chkBackup")
''' .DataValue("Checked"). A group lists the control names to keep; for a group name that was
''' never registered every named control inside the collection is kept. The events get the
''' vData that was passed in, not the group thread.
''' </summary>
Public Class CtrlSaveLoadClass
    ''' <summary>
    ''' FindControl checks this before searching, because a form is never in its own Controls
    ''' collection; a saved entry under the form's name therefore restores the window bounds.
    ''' </summary>
    Private mForm As Form
    ''' <summary>
    ''' Maps a group name to a thread whose keys are the control names to keep; Save and Load read
    ''' only those keys, in their stored order.
    ''' </summary>
    Private mGroup As New DataClass
    ''' <summary>
    ''' Options keyed by control name; the Hashtable indexer returns Nothing for a name never added,
    ''' which SaveComboBox reads as "do not save the item list".
    ''' </summary>
    Private mComboBoxOption As New Hashtable
    ''' <summary>
    ''' Grid options; a missing entry means both column widths and rows are saved.
    ''' </summary>
    Private mDataGridViewOption As New Hashtable
    ''' <summary>
    ''' List view options; a missing entry means items are saved along with column widths.
    ''' </summary>
    Private mListViewOption As New Hashtable
    '-----------------------------------------------------------------------
    '   イベント
    '-----------------------------------------------------------------------
    Public Event eCustomLoad(ByVal vCtrlSaveLoad As CtrlSaveLoadClass, ByVal vData As DataClass, ByVal vGroupName As String, ByVal vContainer As Control.ControlCollection)
    ''' <summary>
    ''' Both events fire after the built-in work and receive the caller's whole vData, so a handler
    ''' may add or overwrite entries anywhere in it, including under vData(vGroupName).
    ''' </summary>
    Public Event eCustomSave(ByVal vCtrlSaveLoad As CtrlSaveLoadClass, ByVal vData As DataClass, ByVal vGroupName As String, ByVal vContainer As Control.ControlCollection)
    '-----------------------------------------------------------------------
    '   [Sub] New           コンストラクタ
    '       Parameters  vForm   対象フォーム(フォーム名のコントロールはフォーム自身)
    '-----------------------------------------------------------------------
    Public Sub New(ByVal vForm As Form)
        mForm = vForm
    End Sub
    '-----------------------------------------------------------------------
    '   [Function] Group    グループの取得(なければ作成)
    '-----------------------------------------------------------------------
    Public Function Group(ByVal vGroupName As String) As CtrlSaveLoadGroupClass
        ' Registering a group switches Save and Load for that name from every named control to the
        ' listed names only; the returned object wraps the thread held in mGroup.
        Return New CtrlSaveLoadGroupClass(mGroup.CreateThread(vGroupName))
    End Function
    '-----------------------------------------------------------------------
    '   [Function] AddComboBoxOption    コンボボックスのオプション(なければ作成)
    '-----------------------------------------------------------------------
    Public Function AddComboBoxOption(ByVal vControlName As String) As ComboBoxOptionClass
        ' Get-or-create: later calls with the same name return the same option object, so settings
        ' made through it accumulate.
        If mComboBoxOption.ContainsKey(vControlName) = False Then
            mComboBoxOption.Add(vControlName, New ComboBoxOptionClass)
        End If
        Return mComboBoxOption(vControlName)
    End Function
    '-----------------------------------------------------------------------
    '   [Function] AddDataGridViewOption    グリッドのオプション(なければ作成)
    '-----------------------------------------------------------------------
    Public Function AddDataGridViewOption(ByVal vControlName As String) As DataGridViewOptionClass
        If mDataGridViewOption.ContainsKey(vControlName) = False Then
            mDataGridViewOption.Add(vControlName, New DataGridViewOptionClass)
        End If
        Return mDataGridViewOption(vControlName)
    End Function
    '-----------------------------------------------------------------------
    '   [Function] AddListViewOption    リストビューのオプション(なければ作成)
    '-----------------------------------------------------------------------
    Public Function AddListViewOption(ByVal vControlName As String) As ListViewOptionClass
        If mListViewOption.ContainsKey(vControlName) = False Then
            mListViewOption.Add(vControlName, New ListViewOptionClass)
        End If
        Return mListViewOption(vControlName)
    End Function
    '-----------------------------------------------------------------------
    '   [Sub] Save          グループのコントロールの値をvData(グループ名)に保存
    '-----------------------------------------------------------------------
    Public Sub Save(ByVal vData As DataClass, ByVal vGroupName As String, ByVal vControls As Control.ControlCollection)
        ' The group thread is created before any control is looked up, so a Save with no matching
        ' controls still leaves an entry, which later lets Load run and raise eCustomLoad.
        Dim xData As DataClass = vData.CreateThread(vGroupName)
        If mGroup.Exists(vGroupName) Then
            ' Listed names with no matching control are skipped silently; the rest are saved in
            ' the group's key order.
            For Each xName As String In mGroup.Thread(vGroupName).Key
                Dim xControl As Control = FindControl(xName, vControls)
                If xControl IsNot Nothing Then
                    ' SaveControl clears this thread first, so values from an earlier save of the
                    ' same control are replaced, not merged.
                    SaveControl(xControl, xData.CreateThread(xName))
                End If
            Next
        Else
            SaveAllControl(xData, vControls)
        End If
        RaiseEvent eCustomSave(Me, vData, vGroupName, vControls)
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] Load          vData(グループ名)からコントロールに読込
    '       Nothing is loaded, and eCustomLoad is not raised, while vData has no entry for the
    '       group yet (a panel or window shown for the first time keeps its initial values).
    '-----------------------------------------------------------------------
    Public Sub Load(ByVal vData As DataClass, ByVal vGroupName As String, ByVal vControls As Control.ControlCollection)
        If vData.Exists(vGroupName) = False Then Exit Sub
        Dim xData As DataClass = vData.Thread(vGroupName)
        If mGroup.Exists(vGroupName) Then
            For Each xName As String In mGroup.Thread(vGroupName).Key
                Dim xControl As Control = FindControl(xName, vControls)
                ' An entry that is missing, or is a plain value rather than a thread, leaves the
                ' control untouched.
                If xControl IsNot Nothing AndAlso xData.Exists(xName) AndAlso xData.DataType(xName) = DataClass.eDataType.Thread Then
                    LoadControlData(xControl, xData.Thread(xName))
                End If
            Next
        Else
            ' Without a registered group, loading is driven by the saved entries rather than the
            ' controls, so entries for controls that no longer exist are ignored.
            LoadControl(xData, vControls)
        End If
        RaiseEvent eCustomLoad(Me, vData, vGroupName, vControls)
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] LoadControl   vData(コントロール名)をコントロールに読込(グループなし)
    '-----------------------------------------------------------------------
    Public Sub LoadControl(ByVal vData As DataClass, ByVal vControls As Control.ControlCollection)
        For Each xName As String In vData.Key
            If vData.DataType(xName) = DataClass.eDataType.Thread Then
                Dim xControl As Control = FindControl(xName, vControls)
                If xControl IsNot Nothing Then
                    LoadControlData(xControl, vData.Thread(xName))
                End If
            End If
        Next
    End Sub
    '-----------------------------------------------------------------------
    '   [Function] FindControl  名前でコントロールを検索(入れ子のコンテナも対象)
    '-----------------------------------------------------------------------
    Private Function FindControl(ByVal vName As String, ByVal vControls As Control.ControlCollection) As Control
        ' The form-name test comes first: with a form named Main, FindControl("Main", ...) returns
        ' the form, which Find on the child collection could not reach.
        If vName = mForm.Name Then Return mForm
        ' Searches nested children too; when several controls share the name, the first one found
        ' is used.
        Dim xFound() As Control = vControls.Find(vName, True)
        If xFound.Length = 0 Then Return Nothing
        Return xFound(0)
    End Function
    '-----------------------------------------------------------------------
    '   [Sub] SaveAllControl    名前のあるコントロールを全て保存
    '-----------------------------------------------------------------------
    Private Sub SaveAllControl(ByVal vData As DataClass, ByVal vControls As Control.ControlCollection)
        For Each xControl As Control In vControls
            ' Skips unnamed controls and types that GetControlType does not know.
            If xControl.Name.Length > 0 AndAlso GetControlType(xControl).Length > 0 Then
                SaveControl(xControl, vData.CreateThread(xControl.Name))
            End If
            ' Runs whether or not the container itself was saved, so a named, supported container
            ' such as a GroupBox is saved together with every named control inside it.
            If xControl.HasChildren Then
                SaveAllControl(vData, xControl.Controls)
            End If
        Next
    End Sub
    '-----------------------------------------------------------------------
    '   [Function] GetControlType   保存する種類("Type"に書く名前)
    '-----------------------------------------------------------------------
    Private Function GetControlType(ByVal vControl As Control) As String
        ' Select Case True takes the first TypeOf that matches, so a derived control maps to its
        ' base's name: a RichTextBox or MaskedTextBox becomes "TextBox", a LinkLabel "Label".
        Select Case True
            Case TypeOf vControl Is Form : Return "Form"
            Case TypeOf vControl Is SplitContainer : Return "SplitContainer"
            Case TypeOf vControl Is TabControl : Return "TabControl"
            Case TypeOf vControl Is DataGridView : Return "DataGridView"
            Case TypeOf vControl Is ListView : Return "ListView"
            Case TypeOf vControl Is ComboBox : Return "ComboBox"
            Case TypeOf vControl Is CheckBox : Return "CheckBox"
            Case TypeOf vControl Is RadioButton : Return "RadioButton"
            Case TypeOf vControl Is TextBoxBase : Return "TextBox"
            Case TypeOf vControl Is Label : Return "Label"
            Case TypeOf vControl Is GroupBox : Return "GroupBox"
        End Select
        ' "" marks an unsupported type: SaveAllControl skips it, but a control listed in a group
        ' is still saved, with only an empty "Type".
        Return ""
    End Function
    '-----------------------------------------------------------------------
    '   [Sub] SaveControl   1コントロールの値を保存(以前の値は消す)
    '-----------------------------------------------------------------------
    Private Sub SaveControl(ByVal vControl As Control, ByVal vData As DataClass)
        Dim xType As String = GetControlType(vControl)
        ' Clearing first drops keys left by an earlier save, such as a grid's "Header" after its
        ' option turns ListOnly on.
        vData.Clear()
        ' LoadControlData picks its branch from the live control, not from this stored value.
        vData.AddData(xType, "Type")
        Select Case xType
            Case "Form"
                ' Callers save only in the normal window state, so the bounds are the normal ones.
                vData.AddData(CStr(vControl.Left), "Left")
                vData.AddData(CStr(vControl.Top), "Top")
                vData.AddData(CStr(vControl.Width), "Width")
                vData.AddData(CStr(vControl.Height), "Height")
            Case "SplitContainer"
                vData.AddData(CStr(CType(vControl, SplitContainer).SplitterDistance), "SplitterDistance")
            Case "TabControl"
                vData.AddData(CStr(CType(vControl, TabControl).SelectedIndex), "SelectedIndex")
            Case "DataGridView"
                SaveDataGridView(CType(vControl, DataGridView), vData)
            Case "ListView"
                SaveListView(CType(vControl, ListView), vData)
            Case "ComboBox"
                SaveComboBox(CType(vControl, ComboBox), vData)
            Case "CheckBox"
                vData.AddData(CStr(CType(vControl, CheckBox).Checked), "Checked")
            Case "RadioButton"
                vData.AddData(CStr(CType(vControl, RadioButton).Checked), "Checked")
            Case "TextBox", "Label"
                vData.AddData(vControl.Text, "Text")
            Case "GroupBox"
                vData.AddData(CStr(vControl.Enabled), "Enabled")
        End Select
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] LoadControlData   1コントロールに値を読込
    '-----------------------------------------------------------------------
    Private Sub LoadControlData(ByVal vControl As Control, ByVal vData As DataClass)
        ' Branches on the live control's type, so each branch reads only the keys that the
        ' matching save branch writes.
        Select Case GetControlType(vControl)
            Case "Form"
                vControl.Location = New Point(CInt(vData.DataValue("Left")), CInt(vData.DataValue("Top")))
                vControl.Size = New Size(CInt(vData.DataValue("Width")), CInt(vData.DataValue("Height")))
            Case "SplitContainer"
                CType(vControl, SplitContainer).SplitterDistance = CInt(vData.DataValue("SplitterDistance"))
            Case "TabControl"
                CType(vControl, TabControl).SelectedIndex = CInt(vData.DataValue("SelectedIndex"))
            Case "DataGridView"
                LoadDataGridView(CType(vControl, DataGridView), vData)
            Case "ListView"
                LoadListView(CType(vControl, ListView), vData)
            Case "ComboBox"
                LoadComboBox(CType(vControl, ComboBox), vData)
            Case "CheckBox"
                ' CStr(Boolean) writes "True" or "False" in any culture, so this comparison
                ' round-trips; any other text reads as unchecked.
                CType(vControl, CheckBox).Checked = (vData.DataValue("Checked") = "True")
            Case "RadioButton"
                CType(vControl, RadioButton).Checked = (vData.DataValue("Checked") = "True")
            Case "TextBox", "Label"
                vControl.Text = vData.DataValue("Text")
            Case "GroupBox"
                vControl.Enabled = (vData.DataValue("Enabled") = "True")
        End Select
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] SaveDataGridView  列幅("Header")と行("List")(行番号)(列番号)
    '       Rows and columns are numbered from "0"; the new-row line is not saved. An unset
    '       check-box cell is saved as "False".
    '-----------------------------------------------------------------------
    Private Sub SaveDataGridView(ByVal vGrid As DataGridView, ByVal vData As DataClass)
        ' Nothing when no option was registered for this grid, in which case both parts below are
        ' saved; with ListOnly and HeaderOnly both set, neither is saved.
        Dim xOption As DataGridViewOptionClass = mDataGridViewOption(vGrid.Name)
        If xOption Is Nothing OrElse xOption.ListOnly = False Then
            Dim xHeader As DataClass = vData.CreateThread("Header")
            For Each xColumn As DataGridViewColumn In vGrid.Columns
                ' Keyed by the column's Index, not its DisplayIndex, so only widths are kept, not
                ' a changed column order.
                xHeader.CreateThread(CStr(xColumn.Index)).AddData(CStr(xColumn.Width), "Width")
            Next
        End If
        If xOption Is Nothing OrElse xOption.HeaderOnly = False Then
            Dim xList As DataClass = vData.CreateThread("List")
            For Each xRow As DataGridViewRow In vGrid.Rows
                If xRow.IsNewRow = False Then
                    ' Load uses these keys only for their order: rows are re-added one after
                    ' another, not placed by index.
                    Dim xRowData As DataClass = xList.CreateThread(CStr(xRow.Index))
                    For Each xCell As DataGridViewCell In xRow.Cells
                        If xCell.Value Is Nothing AndAlso TypeOf xCell Is DataGridViewCheckBoxCell Then
                            xRowData.AddData("False", CStr(xCell.ColumnIndex))
                        ElseIf xCell.Value Is Nothing Then
                            xRowData.AddData("", CStr(xCell.ColumnIndex))
                        Else
                            xRowData.AddData(CStr(xCell.Value), CStr(xCell.ColumnIndex))
                        End If
                    Next
                End If
            Next
        End If
    End Sub
    Private Sub LoadDataGridView(ByVal vGrid As DataGridView, ByVal vData As DataClass)
        If vData.Exists("Header") Then
            With vData.Thread("Header")
                For Each xKey As String In .Key
                    ' Widths for columns beyond the grid's current count are dropped: with 5 saved
                    ' and 3 columns now, keys "3" and "4" are skipped.
                    If CInt(xKey) < vGrid.Columns.Count Then
                        vGrid.Columns(CInt(xKey)).Width = CInt(.Thread(xKey).DataValue("Width"))
                    End If
                Next
            End With
        End If
        If vData.Exists("List") Then
            ' Existing rows are removed before the saved ones are appended, so loading replaces
            ' the grid's contents rather than extending them.
            vGrid.Rows.Clear()
            With vData.Thread("List")
                For Each xKey As String In .Key
                    ' Rows.Add() returns the new row's index, and Rows(...) fetches that row so
                    ' its cells can be filled.
                    Dim xRow As DataGridViewRow = vGrid.Rows(vGrid.Rows.Add())
                    With .Thread(xKey)
                        For Each xColumn As String In .Key
                            ' A check-box cell gets a Boolean: "True" ticks it, "False" or "" (unset) doesn't.
                            If CInt(xColumn) < xRow.Cells.Count AndAlso TypeOf xRow.Cells(CInt(xColumn)) Is DataGridViewCheckBoxCell Then
                                xRow.Cells(CInt(xColumn)).Value = (.DataValue(xColumn) = "True")
                            ElseIf CInt(xColumn) < xRow.Cells.Count Then
                                xRow.Cells(CInt(xColumn)).Value = .DataValue(xColumn)
                            End If
                        Next
                    End With
                Next
            End With
        End If
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] SaveListView  列幅("ColumnHeader")と項目("ListViewItem")(項目名)
    '       An item thread holds "Text" and "SubItem"(sub-item name). The first sub-item (the
    '       item's own text) is kept under the item's name, as ListViewItem.Name is the name
    '       of that sub-item.
    '-----------------------------------------------------------------------
    Private Sub SaveListView(ByVal vListView As ListView, ByVal vData As DataClass)
        Dim xOption As ListViewOptionClass = mListViewOption(vListView.Name)
        ' Unlike grids, column widths are always saved; the list view option cannot skip them.
        Dim xHeader As DataClass = vData.CreateThread("ColumnHeader")
        For Each xColumn As ColumnHeader In vListView.Columns
            xHeader.CreateThread(CStr(xColumn.Index)).AddData(CStr(xColumn.Width), "Width")
        Next
        ' HeaderOnly stops here, after the widths but before any "ListViewItem" thread is created.
        If xOption IsNot Nothing AndAlso xOption.HeaderOnly Then Exit Sub
        Dim xList As DataClass = vData.CreateThread("ListViewItem")
        For Each xItem As ListViewItem In vListView.Items
            ' Items are keyed by Name, and LoadListView restores Name from this key.
            Dim xItemData As DataClass = xList.CreateThread(xItem.Name)
            xItemData.AddData(xItem.Text, "Text")
            Dim xSub As DataClass = xItemData.CreateThread("SubItem")
            For xNo As Integer = 0 To xItem.SubItems.Count - 1
                If xNo = 0 Then
                    xSub.AddData(xItem.SubItems(xNo).Text, xItem.Name)
                Else
                    xSub.AddData(xItem.SubItems(xNo).Text, xItem.SubItems(xNo).Name)
                End If
            Next
        Next
    End Sub
    Private Sub LoadListView(ByVal vListView As ListView, ByVal vData As DataClass)
        If vData.Exists("ColumnHeader") Then
            With vData.Thread("ColumnHeader")
                For Each xKey As String In .Key
                    If CInt(xKey) < vListView.Columns.Count Then
                        vListView.Columns(CInt(xKey)).Width = CInt(.Thread(xKey).DataValue("Width"))
                    End If
                Next
            End With
        End If
        If vData.Exists("ListViewItem") Then
            vListView.Items.Clear()
            With vData.Thread("ListViewItem")
                For Each xKey As String In .Key
                    ' Items.Add(text) also creates sub-item 0 holding that text, which is why the
                    ' loop below skips the key equal to the item's name.
                    Dim xItem As ListViewItem = vListView.Items.Add(.Thread(xKey).DataValue("Text"))
                    xItem.Name = xKey
                    With .Thread(xKey).Thread("SubItem")
                        For Each xSubKey As String In .Key
                            If xSubKey <> xKey Then
                                ' Add returns the new sub-item, so its name is restored in the
                                ' same statement.
                                xItem.SubItems.Add(.DataValue(xSubKey)).Name = xSubKey
                            End If
                        Next
                    End With
                Next
            End With
        End If
    End Sub
    '-----------------------------------------------------------------------
    '   [Sub] SaveComboBox  "Text"と"SelectedValue"(データ連結でなければ表示文字列)
    '       The item list ("Items") is kept only when the option says so.
    '-----------------------------------------------------------------------
    Private Sub SaveComboBox(ByVal vComboBox As ComboBox, ByVal vData As DataClass)
        ' Nothing unless AddComboBoxOption was called for this name; without an option, the item
        ' list is not saved.
        Dim xOption As ComboBoxOptionClass = mComboBoxOption(vComboBox.Name)
        vData.AddData(vComboBox.Text, "Text")
        ' SelectedValue is Nothing when the box is not data-bound or nothing is selected, so the
        ' displayed text is stored in its place.
        If vComboBox.SelectedValue Is Nothing Then
            vData.AddData(vComboBox.Text, "SelectedValue")
        Else
            vData.AddData(CStr(vComboBox.SelectedValue), "SelectedValue")
        End If
        ' A data-bound box is skipped because its Items cannot be edited while DataSource is set.
        If xOption IsNot Nothing AndAlso xOption.SaveListItems AndAlso vComboBox.DataSource Is Nothing Then
            Dim xItems As DataClass = vData.CreateThread("Items")
            For Each xItem As Object In vComboBox.Items
                xItems.AddData(CStr(xItem))
            Next
        End If
    End Sub
    Private Sub LoadComboBox(ByVal vComboBox As ComboBox, ByVal vData As DataClass)
        ' Saved items replace the current list only for an unbound box, and are added in the saved
        ' key order.
        If vData.Exists("Items") AndAlso vComboBox.DataSource Is Nothing Then
            vComboBox.Items.Clear()
            With vData.Thread("Items")
                For Each xKey As String In .Key
                    vComboBox.Items.Add(.DataValue(xKey))
                Next
            End With
        End If
        ' A bound box is restored by value and an unbound one by its text; for an unbound box the
        ' stored "SelectedValue" is not read.
        If vComboBox.DataSource IsNot Nothing Then
            vComboBox.SelectedValue = vData.DataValue("SelectedValue")
        Else
            vComboBox.Text = vData.DataValue("Text")
        End If
    End Sub

End Class
