' Stand-in for the Windows comctl32 drag-image calls (ImageList_BeginDrag ... ImageList_EndDrag),
' which cannot be called here. Nothing is drawn; every call reports success so the drag goes on.

Namespace MarkupTreeLib.BelvoRo.VB

    Public Class ImageListClass

        '-----------------------------------------------------------------------
        '   [Function] ImageList_BeginDrag      ドラッグ画像の開始
        '-----------------------------------------------------------------------
        Public Shared Function ImageList_BeginDrag(himlTrack As IntPtr, iTrack As Integer, dxHotspot As Integer, dyHotspot As Integer) As Boolean
            Return True
        End Function

        '-----------------------------------------------------------------------
        '   [Function] ImageList_DragEnter      ドラッグ画像の表示
        '-----------------------------------------------------------------------
        Public Shared Function ImageList_DragEnter(hwndLock As IntPtr, x As Integer, y As Integer) As Boolean
            Return True
        End Function

        '-----------------------------------------------------------------------
        '   [Function] ImageList_DragMove       ドラッグ画像の移動
        '-----------------------------------------------------------------------
        Public Shared Function ImageList_DragMove(x As Integer, y As Integer) As Boolean
            Return True
        End Function

        '-----------------------------------------------------------------------
        '   [Function] ImageList_DragShowNolock ドラッグ画像の表示/非表示
        '-----------------------------------------------------------------------
        Public Shared Function ImageList_DragShowNolock(fShow As Boolean) As Boolean
            Return True
        End Function

        '-----------------------------------------------------------------------
        '   [Function] ImageList_DragLeave      ドラッグ画像の消去
        '-----------------------------------------------------------------------
        Public Shared Function ImageList_DragLeave(hwndLock As IntPtr) As Boolean
            Return True
        End Function

        '-----------------------------------------------------------------------
        '   [Sub] ImageList_EndDrag             ドラッグ画像の終了
        '-----------------------------------------------------------------------
        Public Shared Sub ImageList_EndDrag()
        End Sub

    End Class

End Namespace
