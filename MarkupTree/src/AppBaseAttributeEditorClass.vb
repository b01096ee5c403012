' Base class for a bulk attribute-editing window built on FormAttributeEditor; subclasses supply
' the list filling and every attribute operation. The constructor sets up the form, then the host
' injects the main form, tree root and settings through write-only properties. DispIdentList fills
' the checked list lstIdent from the tree and may collect into WorkData, which is replaced each
' time the list is rebuilt. A context menu on lstIdent offers bulk check and uncheck commands
' routed through ContextMenu_Click. SetTargetLevelList turns the level text box into a lookup set
' for subclasses.
Imports MarkupTreeLib.BelvoRo.VB

Public MustInherit Class AppBaseAttributeEditorClass
    Implements AppAttributeEditorInterface

    Protected mForm As FormAttributeEditor
    Protected mFormMain As FormMarkupMain
    Protected mApp As AppApplicationInterface
    Protected mAppProperty As AppPropertyInterface
    Protected mTopNode As DataClass
    Protected mPath As String
    ''' <summary>
    ''' Used as a set: only the keys matter, and every value is an empty string.
    ''' </summary>
    Protected mTargetLevelList As Hashtable
    Protected mWorkData As DataClass
    Protected mCtrl As CtrlSaveLoadClass
    Protected WithEvents mMsg As MessageControlClass
    Protected mContextMenu As BelvoRo.VB.AppAttributeEditorMenuClass

    Public Sub New(vForm As FormAttributeEditor, vTopNode As DataClass, vApp As AppApplicationInterface, vAppProperty As AppPropertyInterface)
        mForm = vForm
        mTopNode = vTopNode
        mApp = vApp
        mAppProperty = vAppProperty
        ' Minimum widths keep both panes usable when the splitter is dragged.
        With mForm.SplitContainer1
            .Panel1MinSize = 150
            .Panel2MinSize = 450
        End With
        mWorkData = New DataClass
        ' The subclass override runs here, before mMsg, mCtrl and the image list below are
        ' assigned and before FormMain can be set, so it must not depend on them.
        DispIdentList(mTopNode, mTopNode.LevelNo)
        mForm.txtTargetLevel.ToolTipText = "1以上の数字をカンマで区切って複数指定できます。" & vbCrLf & "例 1,2,3"


        mMsg = New MessageControlClass
        With mMsg
            .Form = mForm
            .RegisterObject("Err", "MsgBox1", New MsgboxMessage("MarkupTree", MsgBoxStyle.Critical))
        End With


        mCtrl = New CtrlSaveLoadClass(mForm)
        ' Only these two controls belong to the "MainForm" group that the save/load helper
        ' handles.
        With mCtrl.Group("MainForm")
            .AddControlName("txtTag")
            .AddControlName("grdMarkupProperty")
        End With


        ' The keys registered here are the names the menu code can look images up by, since the
        ' same ImageList1 is passed to the context menu.
        With mForm.ImageList1.Images
            .Add("ClosedFolder16", My.Resources.ClosedFolde16)
            .Add("OpenFolder16", My.Resources.OpenFolder16)
            .Add("Note16", My.Resources.Note16)
            .Add("Html16", My.Resources.Html16)
            .Add("Tag16", My.Resources.Tag16)
            .Add("Comment16", My.Resources.Comment16)
            .Add("Text16", My.Resources.Text16)
            .Add("Check16", My.Resources.Check16)
            .Add("CheckOff16", My.Resources.CheckOff16)
            .Add("Cut16", My.Resources.Cut16)
            .Add("Copy16", My.Resources.Copy16)
            .Add("Paste16", My.Resources.Paste16)
            .Add("Delete16", My.Resources.Delete16)
            .Add("Up16", My.Resources.Up16)
            .Add("Down16", My.Resources.Down16)
            .Add("Save16", My.Resources.Save16)
            .Add("Undo16", My.Resources.Undo16)
            .Add("Help16", My.Resources.Help16)
            .Add("OpenFile16", My.Resources.OpenFile16)
        End With


    End Sub

    ''' <summary>
    ''' Also rewrites the window title as a fixed label followed by the path.
    ''' </summary>
    Public WriteOnly Property Path As String Implements AppAttributeEditorInterface.Path
        Set(value As String)
            mPath = value
            mForm.Text = "一括編集 " & mPath
        End Set
    End Property

    ''' <summary>
    ''' Setting a new root does not refresh lstIdent; call UpdateIdentList afterwards to show it.
    ''' </summary>
    Public WriteOnly Property TopNode As DataClass Implements AppAttributeEditorInterface.TopNode
        Set(value As DataClass)
            mTopNode = value
        End Set
    End Property

    Public WriteOnly Property AppProperty As AppPropertyInterface Implements AppAttributeEditorInterface.AppProperty
        Set(value As AppPropertyInterface)
            mAppProperty = value
        End Set
    End Property

    Public WriteOnly Property AppApplicationInterface As AppApplicationInterface Implements AppAttributeEditorInterface.AppApplicationInterface
        Set(value As AppApplicationInterface)
            mApp = value
        End Set
    End Property

    Public WriteOnly Property FormMain As FormMarkupMain Implements AppAttributeEditorInterface.FormMain
        Set(value As FormMarkupMain)
            mFormMain = value
        End Set
    End Property

    ''' <summary>
    ''' The list is emptied and WorkData replaced so the rebuild starts from no items and no data
    ''' left over from the previous tree.
    ''' </summary>
    Public Sub UpdateIdentList() Implements AppAttributeEditorInterface.UpdateIdentList
        mForm.lstIdent.Items.Clear()
        mWorkData = New DataClass
        DispIdentList(mTopNode, mTopNode.LevelNo)
    End Sub

    Public Property Ctrl As CtrlSaveLoadClass Implements AppAttributeEditorInterface.Ctrl
        Set(value As CtrlSaveLoadClass)
            mCtrl = value
        End Set
        Get
            Return mCtrl
        End Get
    End Property

    Public MustOverride Sub DispIdentList(ByRef vData As DataClass, vTopLevelNo As Integer) Implements AppAttributeEditorInterface.DispIdentList

    Public ReadOnly Property WorkData As DataClass Implements AppAttributeEditorInterface.WorkData
        Get
            Return mWorkData
        End Get
    End Property



    Public MustOverride Sub ClearAttribute() Implements AppAttributeEditorInterface.ClearAttribute
    Public MustOverride Sub DeleteAttribute() Implements AppAttributeEditorInterface.DeleteAttribute
    Public MustOverride Sub UpdateAttribute() Implements AppAttributeEditorInterface.UpdateAttribute
    Public MustOverride Sub UpdateAttributeAddValue() Implements AppAttributeEditorInterface.UpdateAttributeAddValue
    Public MustOverride Sub UpdateAttributePartialDelete() Implements AppAttributeEditorInterface.UpdateAttributePartialDelete
    Public MustOverride Sub UpdateIdent() Implements AppAttributeEditorInterface.UpdateIdent

    ''' <summary>
    ''' Builds the set of levels the user asked for from the comma-separated text. Each key is the
    ''' split string with surrounding spaces removed. Parts that are not numeric are dropped. A
    ''' repeated level such as "1,1" is stored once.
    ''' </summary>
    Protected Sub SetTargetLevelList()
        mTargetLevelList = New Hashtable
        Dim TargetLevel As String() = mForm.txtTargetLevel.Text.Split(","c)
        For Each Level In TargetLevel
            If IsNumeric(Level) Then
                mTargetLevelList(Level.Trim()) = ""
            End If
        Next
    End Sub

    ''' <summary>
    ''' Any earlier menu is cleared before being replaced, and the new one takes the list's selected
    ''' index at the time it is built, not vIndex.
    ''' </summary>
    Public Sub CreateContextMenuTagList(vIndex As Integer) Implements AppAttributeEditorInterface.CreateContextMenuTagList
        Dim aClick As BaseContextMenuClass.dClick = AddressOf ContextMenu_Click

        If mContextMenu IsNot Nothing Then
            mContextMenu.AllClear()
        End If

        mContextMenu = New BelvoRo.VB.AppAttributeEditorMenuClass(mForm, mForm.lstIdent.SelectedIndex, mForm.ImageList1)

        mContextMenu.AddCustomMenuOfTagList(aClick)

        mForm.lstIdent.ContextMenuStrip = mContextMenu.ContextMenuStrip

    End Sub
    Private Sub ContextMenu_Click(sender As Object, e As System.EventArgs)
        Try
            ' Read late-bound because sender is typed Object; the Tag of the clicked item selects
            ' the command and an unknown tag does nothing.
            Select Case sender.tag
                Case "AllCheck"
                    With mForm.lstIdent
                        For aIndex As Integer = 0 To .Items.Count - 1
                            .SetItemChecked(aIndex, True)
                        Next
                    End With
                ' Checks from the selected item downward and stops at the first item that is
                ' already checked. With six items, 2 selected and 4 checked, items 2 and 3 get
                ' checked; if item 2 is already checked nothing changes.
                Case "NextAllCheck"
                    With mForm.lstIdent
                        ' With no selection (-1) the relative commands do nothing.
                        If .SelectedIndex <> -1 Then
                            For aIndex As Integer = .SelectedIndex To .Items.Count - 1
                                If .GetItemChecked(aIndex) = True Then
                                    Exit For
                                End If
                                .SetItemChecked(aIndex, True)
                            Next
                        End If
                    End With
                ' Alternates from the selected item down: selecting 2 of six gives 2 checked, 3
                ' unchecked, 4 checked, 5 unchecked; items above the selection are left alone.
                Case "StripeCheck"
                    Dim aSetting As Boolean = True
                    With mForm.lstIdent
                        If .SelectedIndex <> -1 Then
                            For aIndex As Integer = .SelectedIndex To .Items.Count - 1
                                .SetItemChecked(aIndex, aSetting)
                                aSetting = Not (aSetting)
                            Next
                        End If
                    End With

                Case "AllUnCheck"
                    With mForm.lstIdent
                        For aIndex As Integer = 0 To .Items.Count - 1
                            .SetItemChecked(aIndex, False)
                        Next
                    End With
                ' Mirror of NextAllCheck: unchecks from the selection until the first item that is
                ' already unchecked.
                Case "NextUnCheck"
                    With mForm.lstIdent
                        If .SelectedIndex <> -1 Then
                            For aIndex As Integer = .SelectedIndex To .Items.Count - 1
                                If .GetItemChecked(aIndex) = False Then
                                    Exit For
                                End If
                                .SetItemChecked(aIndex, False)
                            Next
                        End If
                    End With

            End Select
        Catch ex As Exception
            ' Any failure in a menu command is reported here instead of reaching the menu's event
            ' loop.
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub
End Class
