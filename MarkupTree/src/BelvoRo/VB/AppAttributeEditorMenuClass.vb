' Builds the context menu for checking and unchecking rows in an attribute editor list, each item
' with a Ctrl shortcut, and routes every click to the caller's handler. The constructor must run
' first because it sets the image list, the menu font and the selected row that
' AddCustomMenuOfTagList reads. The three items that work from the selected row are disabled when
' no row is selected (index -1).
Option Explicit On
Option Strict Off

Namespace BelvoRo.VB
  Public Class AppAttributeEditorMenuClass
    Inherits MarkupTreeLib.BelvoRo.VB.BaseContextMenuClass
    ''' <summary>
    ''' Row index captured at construction, where -1 means no selection; the menu does not follow
    ''' later selection changes, so it must be rebuilt to reflect them.
    ''' </summary>
    Private mSelectedIndex As Integer

    Public Sub New(ByVal vForm As Form,
                   ByVal vSelectedIndex As Integer,
                   ByRef vImageList As ImageList)
      MyBase.New(vForm)
      mContextMenuStrip.ImageList = vImageList
      mSelectedIndex = vSelectedIndex
      Dim FontSetting As New AppFontSettingClass
      mContextMenuStrip.Font = FontSetting.GetContextMenuFont()
    End Sub

    Public Sub AddCustomMenuOfTagList(ByVal pClick As MarkupTreeLib.BelvoRo.VB.BaseContextMenuClass.dClick)
      With mContextMenuStrip
        Dim NewMenu As ToolStripMenuItem
        AddMenu(pClick, .Items, "AllCheck", "全てチェック", "AllCheck", "Check16", CType(Keys.Control Or Keys.A, Keys))

        NewMenu = AddMenu(pClick, .Items, "NextAllCheck", "次のチェックまで全てチェック", "NextAllCheck", "NextCheck16", CType(Keys.Control Or Keys.Shift Or Keys.A, Keys))
        ' Items that start from the selected row cannot run without one, so they are disabled
        ' rather than omitted; AllCheck and AllUnCheck stay enabled whatever the selection.
        If mSelectedIndex = -1 Then
          NewMenu.Enabled = False
        End If
        NewMenu = Nothing

        NewMenu = AddMenu(pClick, .Items, "StripeCheck", "交互にチェック", "StripeCheck", "", CType(Keys.Control Or Keys.S, Keys))
        If mSelectedIndex = -1 Then
          NewMenu.Enabled = False
        End If
        NewMenu = Nothing

        AddMenu(pClick, .Items, "AllUnCheck", "全てチェックを外す", "AllUnCheck", "CheckOff16", CType(Keys.Control Or Keys.U, Keys))

        NewMenu = AddMenu(pClick, .Items, "NextUnCheck", "次の未チェックまでチェックを外す", "NextUnCheck", "", CType(Keys.Control Or Keys.Shift Or Keys.U, Keys))
        If mSelectedIndex = -1 Then
          NewMenu.Enabled = False
        End If
        NewMenu = Nothing

      End With
    End Sub
  End Class
End Namespace
