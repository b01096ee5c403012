' Writes timestamped lines to a log file in one of two modes chosen at construction. In Append
' mode each call opens the file named by GetDateFileName, which adds a date suffix per FileCycle,
' and appends one line with mEncoding. In Cyclic mode each call reads the whole file through
' FileStreamClass, drops the oldest lines so that at most MaxLine remain, and rewrites it under
' mFileName without a date suffix. Every write is tried up to 50 times, 100 ms apart, and an
' exception is thrown only after all attempts fail.
Imports System.Threading
''' <summary>
''' ロギングを実行する為のクラスです。
''' </summary>
Public Class LogClass
	''' <summary>
	''' ログの種類を表します。
	''' </summary>
	Public Enum eLogType
		''' <summary>
		''' ログを追記する方式です。
		''' </summary>
		Append = 0
		''' <summary>
		''' ログファイルはMaxLineの設定に従い、Maxに達するとログデータが上書きされます
		''' </summary>
		Cyclic = 1
	End Enum
	''' <summary>
	''' ログのファイル分割周期です。
	''' </summary>
	Public Enum eFileCycle
		''' <summary>
		''' 分割しません。
		''' </summary>
		None = 0
		''' <summary>
		''' 1日単位でログをファイルを分割します。
		''' </summary>
		Day = 1
		''' <summary>
		''' 1ヶ月単位でログファイルを分割します。
		''' </summary>
		Month = 2
		''' <summary>
		''' 1年単位でログファイルを分割します。
		''' </summary>
		Year = 3
	End Enum

	Private Const MAX_LINE As Integer = 500

	Private mFileName As String
	Private mLogType As eLogType = eLogType.Append
	Private mFileCycle As eFileCycle = eFileCycle.None
	Private mMaxLine As Integer = MAX_LINE
	Private mEncoding As System.Text.Encoding

	''' <summary>
	''' Cyclic方式で保持するログの最大行数を指定します。
	''' </summary>
	Public Property MaxLine() As Integer
		Get
			Return mMaxLine
		End Get
		Set(ByVal value As Integer)
			mMaxLine = value
		End Set
	End Property

	''' <summary>
	''' ログの種類をプロパティ
	''' </summary>
	Public Property LogType() As eLogType
		Get
			Return mLogType
		End Get
		Set(ByVal value As eLogType)
			mLogType = value
		End Set
	End Property

	''' <summary>
	''' ファイルの分割周期を指定します。
	''' </summary>
	Public Property FileCycle() As eFileCycle
		Get
			Return mFileCycle
		End Get
		Set(ByVal value As eFileCycle)
			mFileCycle = value
		End Set
	End Property

	''' <summary>
	''' LogClassの初期化をします。
	''' </summary>
	''' <param name="vFileName">ログファイル名を指定します。</param>
	''' <param name="vLogType">記録方式を指定する列挙型を指定します。</param>
	''' <param name="vFileCycle">ログファイルの分割周期を指定します。</param>
	''' <param name="vEncoding">出力するエンコードを指定します [既定値]Shift Jis</param>
	Public Sub New(ByVal vFileName As String, Optional ByVal vLogType As eLogType = eLogType.Append, Optional ByVal vFileCycle As eFileCycle = eFileCycle.Day, Optional ByVal vEncoding As System.Text.Encoding = Nothing)
		If (vEncoding Is Nothing) Then
			mEncoding = System.Text.Encoding.GetEncoding("Shift_JIS")
		Else
			mEncoding = vEncoding
		End If
		With My.Computer.FileSystem
			' A bare file name has an empty directory part, so no folder is created and the file
			' goes to the current directory.
			If System.IO.Path.GetDirectoryName(vFileName) <> "" AndAlso .DirectoryExists(System.IO.Path.GetDirectoryName(vFileName)) = False Then
				.CreateDirectory(System.IO.Path.GetDirectoryName(vFileName))
			End If
		End With

		mFileCycle = vFileCycle
		mLogType = vLogType
		mFileName = vFileName
	End Sub

	''' <summary>
	''' 指定された文字列を日時付きでログファイルに書き込む
	''' </summary>
	''' <param name="vString">書き込む文字列</param>
	Public Sub Write(ByVal vString As String)
		If mLogType = eLogType.Cyclic Then
			Dim vStream As New FileStreamClass
			Dim vStart As Integer
			Dim i As Integer
			' Fifty attempts with a 100 ms pause each give other writers roughly five seconds to
			' release the file.
			For i = 1 To 50			'リトライ
				Try
					If System.IO.File.Exists(mFileName) Then
						vStream.Read(mFileName)
						If vStream.Data.Count + 1 > mMaxLine Then
							vStart = vStream.Data.Count - mMaxLine + 2
						Else
							vStart = 1
						End If
					Else
						vStart = 1
					End If

					Dim vWriteStream As New FileStreamClass
					For j As Integer = vStart To vStream.Data.Count
						' vStart is 1-based while Data is indexed from 0, hence j - 1.
						vWriteStream.Data.Add(vStream.Data.Item(j - 1))
					Next
					vWriteStream.Data.Add(Format(Now, "yyyy/MM/dd HH:mm:ss ff") & vbTab & vString)
					vWriteStream.Write(mFileName, False)

				Catch ex As System.Exception
					System.Threading.Thread.Sleep(100)
					Continue For
				End Try
				' Reached only when the rewrite succeeded; a failure skips it through Continue
				' For.
				Return
			Next
		ElseIf (mLogType = eLogType.Append) Then
			For i As Integer = 1 To 50			'リトライ
				Try
					' FileMode.Append creates the file if it is absent, and FileShare.Read lets
					' other processes read the log while it is open.
					Dim vFs As New System.IO.FileStream(GetDateFileName, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.Read)
					' Disposing the StreamWriter also closes vFs, so the file handle is released
					' before the next attempt or call.
					Using vSw As New System.IO.StreamWriter(vFs, mEncoding)
						vSw.WriteLine(Format(Now, "yyyy/MM/dd HH:mm:ss ff") & vbTab & vString)
					End Using
					vFs = Nothing

				Catch ex As System.Exception
					System.Threading.Thread.Sleep(100)
					Continue For
				End Try
				Return
			Next
		End If
		' Reached only after every attempt failed; the message names mFileName even when the dated
		' name was used.
		Throw New System.Exception("ファイルの書き込みに失敗しました。" & "File=" & mFileName)
	End Sub

	'ファイル名の整形
	Private Function GetDateFileName() As String
		Dim vFilePart As String = ""

		Select Case mFileCycle
			Case eFileCycle.None
				vFilePart = ""
			Case eFileCycle.Day
				' For "logs\app.txt" with Day, the result is logs\app followed by the eight-digit
				' yyyyMMdd date and then .txt, so a new file starts each day.
				vFilePart = Format(Today, "yyyyMMdd")
			Case eFileCycle.Month
				vFilePart = Format(Today, "yyyyMM")
			Case eFileCycle.Year
				vFilePart = Format(Today, "yyyy")
		End Select

		Return System.IO.Path.Combine(System.IO.Path.GetDirectoryName(mFileName), System.IO.Path.GetFileNameWithoutExtension(mFileName) & vFilePart & System.IO.Path.GetExtension(mFileName))
	End Function

End Class
