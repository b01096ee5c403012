' Keeps one SQLite connection open from construction until Disconnect and runs raw SQL text on it.
' ExecuteNonQuery, GetReader and Read record the last text in the SQL property; ExistsTable and
' GetRecordCount do not. Read pushes each row to eRead handlers through a MySQLiteDataReader
' wrapper and closes the reader afterwards. ExistsTable builds its query with SqlCreateClass and
' SqlModuleSQLite rather than writing the text by hand. BeginTransaction stores the transaction,
' and Commit or Rollback ends it.
Imports System.Data.SQLite


''' <summary>
''' SQLiteの接続クラス
''' </summary>
''' <remarks></remarks>
Public Class SQLiteClass

  ''' <summary>
  ''' Handlers get a wrapper built fresh for each row, so assigning to the ByRef parameter only
  ''' replaces that temporary object.
  ''' </summary>
  Public Delegate Sub eReadEventHandler(ByRef vReader As MySQLiteDataReader)
  Public Event eRead As eReadEventHandler

  ''' <summary>
  ''' Created with the instance and opened in New, so each method assumes an open connection until
  ''' Disconnect.
  ''' </summary>
  Private mConnect As New SQLiteConnection
  ''' <summary>
  ''' Nothing while no transaction is active; Commit and Rollback clear it, so a second Commit or
  ''' Rollback does nothing.
  ''' </summary>
  Private mTrans As SQLiteTransaction
  Private mSQL As String

  Public ReadOnly Property Connect As SQLiteConnection
    Get
      Return mConnect
    End Get
  End Property

  Public ReadOnly Property SQL As String
    Get
      Return mSQL
    End Get
  End Property

  Public Sub New(ByVal vFilePath As String)

    With mConnect
      .ConnectionString = "Data Source=" & vFilePath & ";Version=3;"
      .Open()
    End With

  End Sub

  Public Sub BeginTransaction()
    mTrans = mConnect.BeginTransaction()
  End Sub

  Public Sub Commit()

    If mTrans Is Nothing = False Then
      mTrans.Commit()
      mTrans = Nothing
    End If

  End Sub

  Public Sub Rollback()
    If mTrans Is Nothing = False Then
      mTrans.Rollback()
      mTrans = Nothing
    End If
  End Sub


  Public Sub ExecuteNonQuery(ByVal vSql As String)
    mSQL = vSql
    Dim vCmd = mConnect.CreateCommand()
    vCmd.CommandText = vSql
    vCmd.ExecuteNonQuery()
  End Sub

  ''' <summary>
  ''' The caller owns the returned reader and must close it; nothing here closes it.
  ''' </summary>
  Public Function GetReader(ByVal vSQL As String) As SQLiteDataReader
    mSQL = vSQL
    Dim vCmd As New SQLiteCommand(vSQL, mConnect)
    GetReader = vCmd.ExecuteReader()
  End Function

  Public Sub Read(ByVal vSQL As String)

    mSQL = vSQL
    Dim vCmd As New SQLiteCommand(vSQL, mConnect)
    Dim vReader As SQLiteDataReader = vCmd.ExecuteReader()

    With vReader

      ' The Finally closes the reader even if a handler throws, and the wrapper shares this
      ' reader, so handlers must not keep it past the event.
      Try
        '次のレコードを読み込む
        While vReader.Read
          RaiseEvent eRead(New MySQLiteDataReader(vReader))
        End While
      Finally
        .Close()
      End Try

    End With

  End Sub

  Public Function ExistsTable(ByVal vTableName As String) As Boolean
    Dim vSql As New SqlCreateClass(New SqlModuleSQLite())
    With vSql
      .PushItem("count(*)")
      .TableName = "sqlite_master"
      .Block("and", "条件").AddOperator("type", "=", "table").
      AddOperator("name", "=", vTableName)
      .Where = .Block("条件").CreateWhere()
    End With

    Dim rtn As Boolean
    Dim sql As String = vSql.CreateSelect()
    Dim cmd As New SQLiteCommand(sql, mConnect)
    Dim reader As SQLiteDataReader = cmd.ExecuteReader()

    While reader.Read
      ' count(*) gives a single row, e.g. 1 when a table with that name is in sqlite_master,
      ' giving True; 0 gives False.
      If reader.GetInt16(0) = 0 Then
        rtn = False
      Else
        rtn = True
      End If
    End While
    reader.Close()
    cmd.Dispose()
    reader = Nothing

    ExistsTable = rtn
  End Function

  ''' <summary>
  ''' Returns the first column of the first row, read as a 64-bit integer, or 0 when there are no rows; mSQL is
  ''' not updated.
  ''' </summary>
  Public Function GetRecordCount(ByVal vSql As String) As Integer

    Dim cmd As New SQLiteCommand(vSql, mConnect)
    Dim reader As SQLiteDataReader = cmd.ExecuteReader()

    Try
      While reader.Read()
        ' Returning inside the loop exits after the first row, and the Finally still closes the
        ' reader; counts beyond the Integer range make CInt throw.
        Return CInt(reader.GetInt64(0))
      End While
    Finally
      reader.Close()
    End Try
    reader = Nothing

    ' Reached only when the query returns no rows.
    Return 0

  End Function

  Public Sub Disconnect()
    mConnect.Close()
  End Sub

End Class

''' <summary>
''' SQLiteのリーダー
''' </summary>
''' <remarks></remarks>
Public Class MySQLiteDataReader

  Private mReader As SQLiteDataReader

  Public Sub New(ByRef vReader As SQLiteDataReader)
    ' Holds a reference to the caller's reader and does not close it.
    mReader = vReader
  End Sub

  Public Function GetItem(ByVal vName As String) As String
    ' GetOrdinal throws when no column has that name.
    Return mReader.GetString(mReader.GetOrdinal(vName))
  End Function

End Class
