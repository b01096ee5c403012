''' <summary>
''' 一般的にアプリケーションが管理している設定ファイルのパスを管理するクラスです。
''' アプリケーション起動時の設定ファイルの読み取りはインストール時に設定ファイルが自動配置
''' された場所にありますが、アプリケーションの動作による作成や更新はユーザフォルダ以下を
''' 指すよにします。
''' </summary>
Public Class IniFilePathClass

	Private mIniFileName As String
	''' <summary>
	''' Set only by GetIniFilePathForOpen, so IniFilePathForSave and ApplicationDataFolder have no
	''' path until that method has been called once.
	''' </summary>
	Private mIniFilePathForSave As String
	Private mCompanyName As String
	Private mApplicationName As String


	''' <summary>
	''' 会社名プロパティ
	''' </summary>
	Public Property CompanyName() As String
		Get
			Return mCompanyName
		End Get
		Set(ByVal value As String)
			mCompanyName = value
		End Set
	End Property

	''' <summary>
	''' アプリケーション名プロパティ
	''' </summary>
	Public Property ApplicationName() As String
		Get
			Return mApplicationName
		End Get
		Set(ByVal value As String)
			mApplicationName = value
		End Set
	End Property

	''' <summary>
	''' 設定ファイル名プロパティ
	''' </summary>
	Public Property IniFileName() As String
		Get
			Return mIniFileName
		End Get
		Set(ByVal value As String)
			mIniFileName = value
		End Set
	End Property

	''' <summary>
	''' アプリケーションが設定ファイルを保存するパスを返します。
	''' </summary>
	Public ReadOnly Property IniFilePathForSave() As String
		Get
			Return mIniFilePathForSave
		End Get
	End Property

	''' <summary>
	''' アプリケーションが一般的に使用するデータを書き込んで良いフォルダを返します。
	''' </summary>
	Public ReadOnly Property ApplicationDataFolder() As String
		Get
			Return System.IO.Path.GetDirectoryName(mIniFilePathForSave)
		End Get
	End Property

	''' <summary>
	''' アプリケーションが設定ファイルを読み込む時に使用するパスを返します。
	''' </summary>
	Public Function GetIniFilePathForOpen() As String
		Dim vIniOpenFilePath As String

		Dim vSavePath As String

		' The user's roaming application data folder; when it comes back empty, both reading and
		' saving fall back to the executable's folder.
		vSavePath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
		If vSavePath = "" Then
			vSavePath = My.Application.Info.DirectoryPath	'無理やり
			vIniOpenFilePath = My.Application.Info.DirectoryPath & "\" & mIniFileName	'無理やり
		Else
			' The per-user folder becomes ApplicationData\CompanyName\ApplicationName and is
			' created here, so a later save into it does not fail for a missing directory.
			vSavePath = vSavePath & "\" & mCompanyName & "\" & mApplicationName
			If My.Computer.FileSystem.DirectoryExists(vSavePath) = False Then
				My.Computer.FileSystem.CreateDirectory(vSavePath)
			End If

			' A user copy wins when it exists; otherwise the copy installed next to the executable
			' is read.
			If My.Computer.FileSystem.FileExists(vSavePath & "\" & mIniFileName) = True Then
				vIniOpenFilePath = vSavePath & "\" & mIniFileName
			Else
				vIniOpenFilePath = My.Application.Info.DirectoryPath & "\" & mIniFileName
			End If

		End If

		' The save path always points into the user folder, even when the installed copy was
		' opened, so the first save creates the user copy.
		mIniFilePathForSave = vSavePath & "\" & mIniFileName

		Return vIniOpenFilePath
	End Function


End Class
