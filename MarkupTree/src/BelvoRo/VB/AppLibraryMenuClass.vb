Option Explicit On
Option Strict Off

Namespace BelvoRo.VB
  ''' <summary>
  ''' Context menu for library list items. It offers only Copy, on Ctrl+C.
  ''' </summary>
  Public Class AppLibraryMenuClass
    Inherits MarkupTreeLib.BelvoRo.VB.BaseContextMenuClass

    Public Sub New(ByVal vForm As Form,
                   ByVal vImageList As ImageList)
      MyBase.New(vForm)
      ' The image list is assigned in the constructor, so every item that
      ' AddCustomMenuOfListViewItem adds later shares this one list.
      mContextMenuStrip.ImageList = vImageList
      Dim FontSetting As New AppFontSettingClass
      mContextMenuStrip.Font = FontSetting.GetContextMenuFont()
    End Sub

    Public Sub AddCustomMenuOfListViewItem(ByVal pClick As MarkupTreeLib.BelvoRo.VB.BaseContextMenuClass.dClick)
      With mContextMenuStrip
        ' Keys.Control Or Keys.C combines the modifier flag and the key into one Ctrl+C shortcut
        ' value, and CType turns the combined result back into a Keys value.
        AddMenu(pClick, .Items, "Copy", "コピー(&C)", "Copy", "Copy16", CType(Keys.Control Or Keys.C, Keys))
      End With
    End Sub
  End Class
End Namespace
