' Tracks open files by path and watches each one for writes. AddFile records the path, file type,
' owning form number and last write time under the path key, then points that form's
' FileSystemWatcher1 at the file; RemoveFile stops that watcher and drops the entry. A form has a
' single watcher, so it follows only the file most recently added for it.
Imports System.IO
Imports MarkupTreeLib.BelvoRo.VB

Public Class AppFileListClass
    Private mFileList As DataClass
    Public Enum enumFileType
        eMarkup = 0
        eCss = 1
    End Enum

    Public Property FileList() As DataClass
        Set(value As DataClass)
            mFileList = value
        End Set
        Get
            Return mFileList
        End Get
    End Property

    Public Sub New()
        mFileList = New DataClass
    End Sub

    'ファイルの追加
    Public Sub AddFile(vPath As String, vFileType As enumFileType, vFormNo As Integer)
        Dim vData As DataClass

        vData = mFileList.CreateThread(vPath)
        vData.AddData(vPath, "FilePath")
        vData.AddData(vFileType, "FileType")
        vData.AddData(vFormNo, "FormNo")

        ' The time is stored as formatted text down to hundredths of a second ("ff").
        vData.AddData(Format(File.GetLastWriteTime(vPath), "yyyy/MM/dd HH:mm:ss ff"), "LastWriteTime")

        StartWatch(gForms(vFormNo), vPath)

    End Sub

    'ファイルの削除
    Public Sub RemoveFile(vPath As String)
        ' Removing a path that is not listed does nothing.
        If mFileList.Exists(vPath) Then
            EndWatch(gForms(CInt(mFileList.Thread(vPath).DataValue("FormNo"))))
            mFileList.RemoveData(vPath)
        End If
    End Sub

    Private Sub StartWatch(vForm As FormMarkupMain, vPath As String)
        Dim vWatcher As FileSystemWatcher

        vWatcher = vForm.FileSystemWatcher1

        ' Stopped first: Mono keeps watching the whole old folder when Path and Filter change
        ' while events are raised, so writes to other files would count as changes.
        vWatcher.EnableRaisingEvents = False
        vWatcher.Path = Path.GetDirectoryName(vPath)
        vWatcher.Filter = Path.GetFileName(vPath)

        vWatcher.NotifyFilter = IO.NotifyFilters.LastWrite

        ' Setting SynchronizingObject to the form makes the watcher raise its events on the form's
        ' UI thread.
        vWatcher.SynchronizingObject = vForm

        'インスタンスを有効にする
        vWatcher.EnableRaisingEvents = True

    End Sub

    Private Sub EndWatch(vForm As FormMarkupMain)
        vForm.FileSystemWatcher1.EnableRaisingEvents = False
    End Sub


    '機能：ファイルが存在するか調査
    '引数：vPath   ファイルのパス
    '戻値：True  存在する
    '　　：False 存在しない
    Public Function ExistsFile(vPath As String) As Boolean

        Return mFileList.Exists(vPath)

    End Function

End Class
