' Holds the application-wide state and the startup helpers for the markup tree editor. SetIniFile
' locates and loads the XML configuration, fills gConfig and gConfigInfo, and seeds the library
' database. ConnectDB derives its database paths from gIniFileName, so SetIniFile must run before
' it. The form layout helpers read and write window geometry through gConfig, and saving writes
' the whole configuration back to gIniFileName. The path helpers use Uri to convert between
' relative and absolute paths, and the drag fields hold the shared state of one custom drag
' operation.
Imports System.Runtime.InteropServices
Imports MarkupTreeLib.BelvoRo.VB
Imports IO = System.IO
Imports MarkupTreeLib
Imports System.Text.RegularExpressions
Imports System.Windows
Imports MarkupTree.BelvoRo.VB

Module ModuleMain
    ''' <summary>
    ''' Each alternative except Top has a trailing wildcard, so when used as a regular expression it
    ''' matches any identifier beginning with one of these prefixes, while Top is matched literally.
    ''' </summary>
    Public Const ALL_MARKUP_IDENT As String = "HtmlTag.*|VirtualTag.*|HtmlText.*|Comment.*|InnerScript.*|Script.*|Style.*|Exclamation.*|Question.*|ConditionalSection.*|Top"
    Public gConfig As DataClass
    Public gConfigInfo As DataClass
    Public gIniFileName As String
    Public gInfoFileName As String
    Public gForms As New Hashtable
    Public gFormNo As Integer = 0
    Public gFormLibrary As FormLibrary
    Public gFormSetting As FormSetting
    Public gFormVTagBatchReplace As FormVTagBatchReplace
    ''' <summary>
    ''' Both stay Nothing until ConnectDB creates them.
    ''' </summary>
    Public gSqlLib As SQLiteClass = Nothing
    Public gSqlWork As SQLiteClass = Nothing
    Public gFileList As AppFileListClass
    Public gDaialogFlag As Boolean


    Public gCommand As CommandLineClass

    ''' <summary>
    ''' These are filled while a custom drag is in progress, so that the drop side can read what was
    ''' dragged, the target node, the intended action and the receiving form.
    ''' </summary>
    Public gDragSourceString As String
    Public gDragTarget As Windows.Forms.TreeNode
    Public gDragAction As enumDragAction
    Public gDropForm As FormMarkupMain


    ''' <summary> Windows Messegeライブラリ </summary>
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, _
        ByVal lParam As Integer) As Integer

    Public gAppLibrary As MarkupTree.BelvoRo.VB.AppLibraryClass = Nothing
    Public gFontClass As FontClass

    ''' <summary>
    ''' Reads the settings from wherever GetIniFilePathForOpen finds them, then copies that file to
    ''' the save location if it differs, so that all later saves go to one place.
    ''' </summary>
    Public Sub SetIniFile()
        Dim vIniFile As New MarkupTreeLib.BelvoRo.VB.IniFilePathClass

        vIniFile.CompanyName = "BelvoRo"
        vIniFile.ApplicationName = "MarkupTree"
        vIniFile.IniFileName = "MarkupTree.xml"

        'INIファイル読み込み
        ModuleMain.gIniFileName = vIniFile.GetIniFilePathForOpen() '読み込むのは昔のファイル

        ModuleMain.gConfig = New MarkupTreeLib.BelvoRo.VB.DataClass
        Dim vDataLoad As New MarkupTreeLib.BelvoRo.VB.DataSaveLoadClass
        vDataLoad.LoadXml(ModuleMain.gConfig, ModuleMain.gIniFileName, "config")

        If ModuleMain.gIniFileName <> vIniFile.IniFilePathForSave Then 'コピーが必要
            System.IO.File.Copy(ModuleMain.gIniFileName, vIniFile.IniFilePathForSave)
        End If

        ' From here on gIniFileName is the save path, so SaveFormSetting writes there and
        ' ConnectDB places its databases beside it.
        ModuleMain.gIniFileName = vIniFile.IniFilePathForSave

        '定義情報INIファイルの処理
        vIniFile.IniFileName = "MarkupTreeInfo.xml"
        With vIniFile
            ModuleMain.gInfoFileName = .GetIniFilePathForOpen

            ' The info file is read from the save location, and if it is not there yet,
            ' gConfigInfo stays empty.
            ModuleMain.gInfoFileName = .IniFilePathForSave
        End With

        ModuleMain.gConfigInfo = New MarkupTreeLib.BelvoRo.VB.DataClass
        If IO.File.Exists(gInfoFileName) = True Then
            vDataLoad.LoadXml(gConfigInfo, gInfoFileName, "config")
        End If

        ' The library database is copied from the application folder only when it is absent, so a
        ' user's existing database is never replaced.
        If System.IO.File.Exists(vIniFile.ApplicationDataFolder & "\MarkupTreeLib.db") = False Then
            System.IO.File.Copy(CommonLibClass.GetAppPath & "\MarkupTreeLib.db",
                                vIniFile.ApplicationDataFolder & "\MarkupTreeLib.db")
        End If

    End Sub

    ''' <summary>
    ''' Calling this again is harmless. For a config file at D\MarkupTree.xml it opens
    ''' D\MarkupTreeLib.db and D\MarkupTreeWork.db.
    ''' </summary>
    Public Sub ConnectDB()
        If gSqlLib Is Nothing = True Then
            Dim vText As String = System.IO.Path.GetDirectoryName(gIniFileName) &
                    "\" & System.IO.Path.GetFileNameWithoutExtension(gIniFileName) & "Lib.db"
            gSqlLib = New SQLiteClass(vText)
            If gSqlWork Is Nothing = True Then
                vText = System.IO.Path.GetDirectoryName(gIniFileName) &
                        "\" & System.IO.Path.GetFileNameWithoutExtension(gIniFileName) & "Work.db"
                gSqlWork = New SQLiteClass(vText)
            End If

        End If
    End Sub


    ''' <summary>
    ''' Registers the form and up to two split containers under a group named after the form, then
    ''' restores their stored values from gConfig under that same name.
    ''' </summary>
    Public Sub LoadFormSetting(ByVal vForm As System.Windows.Forms.Form, Optional ByVal vSplitContainer1 As SplitContainer = Nothing, Optional ByVal vSplitContainer2 As SplitContainer = Nothing)
        Dim vDataSaveLoad As New DataSaveLoadClass

        Dim vCtrlSaveLoad As New CtrlSaveLoadClass(vForm)
        With vCtrlSaveLoad.Group(vForm.Name)
            .AddControlName(vForm.Name)
            If vSplitContainer1 Is Nothing = False Then
                .AddControlName(vSplitContainer1.Name)
            End If
            If vSplitContainer2 Is Nothing = False Then
                .AddControlName(vSplitContainer2.Name)
            End If
        End With
        vCtrlSaveLoad.Load(gConfig, vForm.Name, vForm.Controls)

    End Sub

    Public Sub SaveFormSetting(ByVal vForm As System.Windows.Forms.Form, ByVal vSplitContainer1 As SplitContainer, Optional ByVal vSplitContainer2 As SplitContainer = Nothing)

        ' Geometry is skipped when the window is maximized or minimized, so the stored normal-size
        ' bounds are not overwritten.
        If vForm.WindowState = FormWindowState.Maximized Then Exit Sub
        If vForm.WindowState = FormWindowState.Minimized Then Exit Sub

        Dim vDataSaveLoad As New DataSaveLoadClass

        Dim vCtrlSaveLoad As New CtrlSaveLoadClass(vForm)
        With vCtrlSaveLoad.Group(vForm.Name)
            .AddControlName(vForm.Name)
            .AddControlName(vSplitContainer1.Name)
            If vSplitContainer2 Is Nothing = False Then
                .AddControlName(vSplitContainer2.Name)
            End If
        End With
        vCtrlSaveLoad.Save(gConfig, vForm.Name, vForm.Controls)
        ' Records the running version next to the layout, and then the whole of gConfig is written
        ' to disk, not only this form's entry.
        gConfig.AddData(String.Format("{0}", My.Application.Info.Version.ToString), "Version")
        vDataSaveLoad.SaveXml(gConfig, gIniFileName, "config")


    End Sub


    ''' <summary>
    ''' 文字列から'あるいは"を消す。
    ''' </summary>
    ''' <param name="vString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteQuart(ByVal vString As String) As String
        ' Removes one leading quote, and the trailing quote only if it is the same kind. For
        ' example, "abc" becomes abc, 'abc becomes abc, and abc" stays unchanged. A lone " becomes
        ' an empty string, and empty input is returned as is.
        Dim vKeyword As String = vString
        If vString.Length = 0 Then
            Return vString
        End If
        If Left(vKeyword, 1) = """" Then
            vKeyword = vKeyword.Substring(1, vString.Length - 1)
            If Right(vKeyword, 1) = """" Then
                vKeyword = vKeyword.Substring(0, vKeyword.Length - 1)
            End If
            Return vKeyword
        End If

        If Left(vKeyword, 1) = "'" Then
            vKeyword = vKeyword.Substring(1, vString.Length - 1)
            If Right(vKeyword, 1) = "'" Then
                vKeyword = vKeyword.Substring(0, vKeyword.Length - 1)
            End If
        End If
        Return vKeyword
    End Function

    Public Function GetRelativePath(ByVal vPath As String, ByVal vBasePath As String) As String
        ' The base is treated as a file, so only its directory is used. For example, with base
        ' C:\a\b\page.html and path C:\a\c\x.png, the result is ../c/x.png, with forward slashes.
        Dim vDir1 As String = System.IO.Path.GetDirectoryName(vBasePath) & "\"

        '基準がディレクトリの場合はvDir1にディレクトリを""で指定すること。
        Dim u1 As New Uri(vDir1)
        ' UriからRelativeパスの作成
        Dim u2 As New Uri(u1, vPath)

        'UriからUriの相対パスの作成
        'RelativeパスをHTML文字化けを治すために戻す
        Return Uri.UnescapeDataString(u1.MakeRelativeUri(u2).ToString())

    End Function

    ''' <summary>
    ''' vPath がベースURLに対する相対パスであった場合絶対パスを求める
    ''' もともと絶対パスあるいはHTTPアドレスであった場合、そのままを返す
    ''' </summary>
    ''' <param name="vPath"></param>
    ''' <param name="vBasePath">ベースURL。フォルダをベースの場合、最後に/で終わっていること</param>
    ''' <returns></returns>
    Public Function GetAbsolutePath(ByVal vPath As String, ByVal vBasePath As String) As String
        ' http and https paths are returned unchanged, and any other vPath is resolved against
        ' vBasePath.
        Dim vRet As String

        If Regex.Match(vPath, "^http").Success = True Then
            Return vPath
        End If

        If Regex.Match(vBasePath, "^http").Success = True Then
            '                最後のファイル名の部分を取り除く
            vRet = CommonLibClass.GetStringWithRegEx(vBasePath, "(.+\/)[^\/]*$", RegexOptions.None)
            vRet = vRet & vPath
            Return vRet
        End If

        ' For a local base, Uri resolves the .. segments and LocalPath returns a Windows path. For
        ' example, C:\a\b\page.html with ../img/x.png gives C:\a\img\x.png.
        Dim vDir1 As String = System.IO.Path.GetDirectoryName(vBasePath) & "\"

        '基準がディレクトリの場合はvDir1にディレクトリを""で指定すること。
        Dim u1 As New Uri(vDir1)
        ' UriからRelativeパスの作成
        Dim u2 As New Uri(u1, vPath.Replace("/", "\"))
        Return u2.LocalPath.Replace("/", "\")
    End Function

    Public Sub ErrorMessage(ByVal ex As System.Exception)
        ' Shows only the exception message, not the stack trace.
        MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation)
    End Sub

    ''' <summary> カスタムドラッグコントロール用情報を格納するクラス </summary>
    ''' <remarks>Panel等（Controlクラスの派生クラス）が持つDragEnter,DragDropイベントは使用できない。
    ''' 理由はマウスがドラッグで許容コントロールに来た時のイベントを捕らえる方法がないから。
    ''' Dragイベントは起動するので、これを自作事で何とかする</remarks>
    Public Enum enumDragAction
        eNone
        eInsert
        ePaste
    End Enum

End Module
