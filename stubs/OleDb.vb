' STAND-IN for the Access database engine (System.Data.OleDb with the Microsoft.ACE.OLEDB.12.0 provider),
' which can't be had off Windows: Mono's System.Data.OleDb throws NotImplementedException. Only the members
' that NUTRI and Update call, handing the work on to SQLite through Mono.Data.Sqlite: the Data Source file is
' an SQLite database. The build compiles it into both programs only when it does not run on Windows.
Imports System.Data.Common
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        [Integer] = 3
        WChar = 130
        VarWChar = 202
    End Enum

    Public NotInheritable Class OleDbSchemaGuid
        ''' <summary>
        ''' A new GUID on every run, unlike System.Data.OleDb, whose OleDbSchemaGuid.Tables is a
        ''' fixed value; compare it only by this field, never by a stored GUID.
        ''' </summary>
        Public Shared ReadOnly Tables As Guid = Guid.NewGuid()
    End Class

    ''' <summary>
    ''' This stub derives straight from ExternalException, while System.Data.OleDb's OleDbException
    ''' derives from DbException, so here a Catch of DbException does not catch it.
    ''' </summary>
    Public Class OleDbException
        Inherits Runtime.InteropServices.ExternalException

        ' E_FAIL, the code that the provider gives to most errors of a statement
        Friend Const E_FAIL As Integer = &H80004005

        Public Sub New(ByVal Messaggio As String, ByVal Codice As Integer)
            MyBase.New(Messaggio, Codice)
        End Sub
    End Class

    Public Class OleDbConnection
        Implements IDisposable

        Private _ConnectionString As String = ""
        Friend Db As DbConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            _ConnectionString = ConnectionString
        End Sub

        Public Property ConnectionString As String
            Get
                Return _ConnectionString
            End Get
            Set(value As String)
                _ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                If Db Is Nothing Then Return ConnectionState.Closed
                Return Db.State
            End Get
        End Property

        Private Function Voce(ByVal Nome As String) As String
            Dim b As New DbConnectionStringBuilder()
            b.ConnectionString = _ConnectionString
            If b.ContainsKey(Nome) Then Return b(Nome).ToString
            Return ""
        End Function

        ''' <summary>
        ''' Opens the file of Data Source, which must exist: as Access does, Open never creates one.
        ''' </summary>
        Public Sub Open()
            If Db IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Dim Percorso As String = Voce("Data Source").Replace("\", "/")
            If Not IO.File.Exists(Percorso) Then Throw New OleDbException("Could not find file '" & Voce("Data Source") & "'.", OleDbException.E_FAIL)
            Try
                Db = Apri(Percorso)
            Catch ex As Exception When TypeOf ex Is IO.FileNotFoundException OrElse TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is TypeInitializationException OrElse TypeOf ex Is TypeLoadException OrElse TypeOf ex Is EntryPointNotFoundException
                ' SQLite can't be loaded: the provider is missing, as on Windows without the engine.
                Throw New InvalidOperationException("The '" & Voce("Provider") & "' provider is not registered on the local machine.", ex)
            Catch ex As DbException
                Throw New OleDbException(ex.Message, OleDbException.E_FAIL)
            End Try
        End Sub

        <MethodImpl(MethodImplOptions.NoInlining)>
        Private Shared Function Apri(ByVal Percorso As String) As DbConnection
            Dim b As New DbConnectionStringBuilder()
            b("Data Source") = Percorso
            b("FailIfMissing") = "True"
            Dim Conn As New Mono.Data.Sqlite.SqliteConnection(b.ConnectionString)
            Conn.Open()
            Return Conn
        End Function

        Public Sub Close()
            If Db IsNot Nothing Then Db.Close()
            Db = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>
        ''' Only OleDbSchemaGuid.Tables: one row a user table, with TABLE_NAME and TABLE_TYPE "TABLE".
        ''' </summary>
        Public Function GetOleDbSchemaTable(ByVal Schema As Guid, ByVal Restrizioni As Object()) As DataTable
            ' Restrizioni is ignored here, unlike System.Data.OleDb, which filters by it. Only the
            ' two columns are given, and only user tables are listed, so no system tables or views
            ' appear.
            If Schema <> OleDbSchemaGuid.Tables Then Throw New NotSupportedException(Schema.ToString)
            Dim dt As New DataTable("Tables")
            dt.Columns.Add("TABLE_NAME")
            dt.Columns.Add("TABLE_TYPE")
            Dim cmd As New OleDbCommand("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite_%' ORDER BY name", Me)
            Dim rdr As OleDbDataReader = cmd.ExecuteReader()
            Do While rdr.Read()
                dt.Rows.Add(rdr(0).ToString, "TABLE")
            Loop
            rdr.Close()
            Return dt
        End Function
    End Class

    Public Class OleDbParameter
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)

        ''' <summary>
        ''' The statement's ? take the parameters in the order they are added; the name plays no part.
        ''' </summary>
        Public Overloads Function Add(ByVal Nome As String, ByVal Tipo As OleDbType) As OleDbParameter
            ' Nome and Tipo are both ignored, unlike System.Data.OleDb, which sets the parameter's
            ' name and OleDbType. The value goes to SQLite with no conversion to that type.
            Dim p As New OleDbParameter()
            Add(p)
            Return p
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        ' INSERT INTO [t] IN 'file' SELECT ...: a table of another database file
        Private Shared ReadOnly InAltroFile As New Regex("^\s*INSERT\s+INTO\s+(\[[^\]]+\]|\w+)\s+IN\s+'((?:[^']|'')*)'\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private Shared ReadOnly DeleteAsterisco As New Regex("^\s*DELETE\s+\*\s+FROM\s", RegexOptions.IgnoreCase)

        Private _Sql As String
        Private _Conn As OleDbConnection
        Private _Parameters As New OleDbParameterCollection

        Public Sub New(ByVal Sql As String, ByVal Conn As OleDbConnection)
            _Sql = Sql
            _Conn = Conn
        End Sub

        Public ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return _Parameters
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return Esegui(Function(c) c.ExecuteNonQuery())
        End Function

        Public Function ExecuteScalar() As Object
            Return Esegui(Function(c) c.ExecuteScalar())
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return Esegui(Function(c) New OleDbDataReader(c.ExecuteReader()))
        End Function

        ''' <summary>
        ''' Turns the Access SQL into SQLite's and runs it; an error of the engine comes back as OleDbException.
        ''' </summary>
        Private Function Esegui(Of T)(ByVal Azione As Func(Of DbCommand, T)) As T
            If _Conn Is Nothing OrElse _Conn.Db Is Nothing Then Throw New InvalidOperationException("The command requires an open and available Connection.")
            Dim Sql As String = DeleteAsterisco.Replace(_Sql, "DELETE FROM ")
            Dim AltroFile As Match = InAltroFile.Match(Sql)
            Dim c As DbCommand = _Conn.Db.CreateCommand()
            Try
                If AltroFile.Success Then
                    c.CommandText = "ATTACH DATABASE ? AS altrofile"
                    Dim f As DbParameter = c.CreateParameter()
                    f.Value = AltroFile.Groups(2).Value.Replace("''", "'").Replace("\", "/")
                    If Not IO.File.Exists(f.Value.ToString) Then Throw New OleDbException("Could not find file '" & AltroFile.Groups(2).Value & "'.", OleDbException.E_FAIL)
                    c.Parameters.Add(f)
                    c.ExecuteNonQuery()
                    c.Parameters.Clear()
                    Sql = "INSERT INTO altrofile." & AltroFile.Groups(1).Value & " " & AltroFile.Groups(3).Value
                End If
                c.CommandText = Sql
                For Each p As OleDbParameter In _Parameters
                    Dim sp As DbParameter = c.CreateParameter()
                    sp.Value = If(p.Value, DBNull.Value)
                    c.Parameters.Add(sp)
                Next
                Return Azione(c)
            Catch ex As DbException
                Throw New OleDbException(ex.Message, OleDbException.E_FAIL)
            Finally
                If AltroFile.Success Then
                    c.Parameters.Clear()
                    c.CommandText = "DETACH DATABASE altrofile"
                    Try
                        c.ExecuteNonQuery()
                    Catch ex As DbException
                    End Try
                End If
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _Parameters.Clear()
        End Sub
    End Class

    Public Class OleDbDataReader
        Implements IDisposable

        Private _R As DbDataReader

        Friend Sub New(ByVal R As DbDataReader)
            _R = R
        End Sub

        Public Function Read() As Boolean
            Return _R.Read()
        End Function

        Public ReadOnly Property HasRows As Boolean
            Get
                Return _R.HasRows
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return _R.FieldCount
            End Get
        End Property

        ''' <summary>
        ''' Column names are found whatever their case, as Access does.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Nome As String) As Object
            Get
                For i As Integer = 0 To _R.FieldCount - 1
                    If String.Equals(_R.GetName(i), Nome, StringComparison.OrdinalIgnoreCase) Then Return _R.GetValue(i)
                Next
                Throw New IndexOutOfRangeException(Nome)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Indice As Integer) As Object
            Get
                Return _R.GetValue(Indice)
            End Get
        End Property

        Public Function GetName(ByVal Indice As Integer) As String
            Return _R.GetName(Indice)
        End Function

        Public Function IsDBNull(ByVal Indice As Integer) As Boolean
            Return _R.IsDBNull(Indice)
        End Function

        Public Function GetFieldType(ByVal Indice As Integer) As Type
            Return _R.GetFieldType(Indice)
        End Function

        ''' <summary>
        ''' The OLE DB name of the column's type, as the Access provider gives it.
        ''' </summary>
        Public Function GetDataTypeName(ByVal Indice As Integer) As String
            Select Case Type.GetTypeCode(_R.GetFieldType(Indice))
                Case TypeCode.String : Return "DBTYPE_WVARCHAR"
                Case TypeCode.Int16 : Return "DBTYPE_I2"
                ' SQLite hands integers back as Int64, so both sizes are reported as DBTYPE_I4,
                ' Access's long integer.
                Case TypeCode.Int32, TypeCode.Int64 : Return "DBTYPE_I4"
                Case TypeCode.Single : Return "DBTYPE_R4"
                Case TypeCode.Double : Return "DBTYPE_R8"
                Case TypeCode.Decimal : Return "DBTYPE_CY"
                Case TypeCode.Boolean : Return "DBTYPE_BOOL"
                Case TypeCode.DateTime : Return "DBTYPE_DATE"
                Case Else : Return "DBTYPE_VARIANT"
            End Select
        End Function

        Public Sub Close()
            _R.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace
