' Stand-in for Oracle's in-process COM client (the session and database objects that the host
' program hands to UchkExt00), which cannot be had here. It holds only the members that the
' library and its host call, and hands the SQL on to MariaDB in Oracle mode through MySqlConnector,
' supplying what MariaDB lacks: bind variables and the (+) outer join.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports MySqlConnector

Namespace OracleInProcServer

    ''' <summary>The session: opens databases and runs their transactions.</summary>
    <ProgId("OracleInProcServer.XOraSession")>
    Public Class OraSession

        Private ReadOnly m_Databases As New List(Of OraDatabase)
        Friend ServerErrText As String = ""

        ''' <summary>
        ''' DatabaseName is the service, host:port/database; Connect is user/password. Options are
        ''' taken and not used.
        ''' </summary>
        Public Function OpenDatabase(ByVal DatabaseName As String, ByVal Connect As String, ByVal Options As Integer) As OraDatabase
            Dim Service As Match = Regex.Match(DatabaseName, "^(.+):(\d+)/(.+)$")
            If Not Service.Success Then Throw New ArgumentException("The service must be host:port/database: " & DatabaseName)
            Dim Account() As String = Connect.Split({"/"c}, 2)
            Dim Builder As New MySqlConnectionStringBuilder With {
                .Server = Service.Groups(1).Value,
                .Port = CUInt(Service.Groups(2).Value),
                .Database = Service.Groups(3).Value,
                .UserID = Account(0),
                .Password = If(Account.Length > 1, Account(1), ""),
                .AllowUserVariables = True}
            Dim Database As New OraDatabase(Me, New MySqlConnection(Builder.ConnectionString))
            m_Databases.Add(Database)
            Return Database
        End Function

        Public Sub DbBeginTrans()
            For Each Database As OraDatabase In m_Databases
                Database.Run("START TRANSACTION")
            Next
        End Sub

        Public Sub DbCommitTrans()
            For Each Database As OraDatabase In m_Databases
                Database.Run("COMMIT")
            Next
        End Sub

        ''' <summary>The text of the last error the server gave; empty when there was none.</summary>
        Public Function LastServerErrText() As String
            Return ServerErrText
        End Function

    End Class

    ''' <summary>A database opened by the session: one MariaDB connection in Oracle mode.</summary>
    Public Class OraDatabase

        Private ReadOnly m_Session As OraSession
        Private ReadOnly m_Connection As MySqlConnection

        Public ReadOnly Property Parameters As New OraParameters

        Friend Sub New(ByVal Session As OraSession, ByVal Connection As MySqlConnection)
            m_Session = Session
            m_Connection = Connection
            m_Connection.Open()
            Run("SET SESSION sql_mode = 'ORACLE,NO_BACKSLASH_ESCAPES'")
        End Sub

        ''' <summary>Runs the query and keeps all its rows. Options are taken and not used.</summary>
        Public Function DbCreateDynaset(ByVal SQL As String, ByVal Options As Integer) As OraDynaset
            Try
                Using Command As New MySqlCommand(Translate(SQL), m_Connection), Reader As MySqlDataReader = Command.ExecuteReader()
                    Return New OraDynaset(Reader)
                End Using
            Catch ex As MySqlException
                m_Session.ServerErrText = ex.Message
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Runs a statement or a PL/SQL block. Each added parameter is bound as a user variable
        ''' before, and holds what the statement left in it after.
        ''' </summary>
        Public Function DbExecuteSQL(ByVal SQL As String) As Integer
            Dim Names As New List(Of String)(Parameters.Names)
            Try
                If Names.Count > 0 Then
                    Using Command As New MySqlCommand("SET " & String.Join(", ", Names.ConvertAll(Function(Name) "@" & Name & " = @v_" & Name)), m_Connection)
                        For Each Name As String In Names
                            Command.Parameters.AddWithValue("@v_" & Name, Parameters(Name).Value)
                        Next
                        Command.ExecuteNonQuery()
                    End Using
                End If
                DbExecuteSQL = Run(Translate(SQL))
                If Names.Count > 0 Then
                    Using Command As New MySqlCommand("SELECT " & String.Join(", ", Names.ConvertAll(Function(Name) "@" & Name)), m_Connection), Reader As MySqlDataReader = Command.ExecuteReader()
                        Reader.Read()
                        For Index As Integer = 0 To Names.Count - 1
                            Parameters(Names(Index)).Value = Reader.GetValue(Index)
                        Next
                    End Using
                End If
            Catch ex As MySqlException
                m_Session.ServerErrText = ex.Message
                Throw
            End Try
        End Function

        Public Function ExecuteSQL(ByVal SQL As String) As Integer
            Return DbExecuteSQL(SQL)
        End Function

        Friend Function Run(ByVal SQL As String) As Integer
            Using Command As New MySqlCommand(SQL, m_Connection)
                Return Command.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>Rewrites what MariaDB lacks: bind variables and the (+) outer join.</summary>
        Private Function Translate(ByVal SQL As String) As String
            For Each Name As String In Parameters.Names
                SQL = Regex.Replace(SQL, ":" & Name & "\s*:=", "SET @" & Name & " =", RegexOptions.IgnoreCase)
                SQL = Regex.Replace(SQL, ":" & Name & "\b", "@" & Name, RegexOptions.IgnoreCase)
            Next
            ' "A.x = B.y(+)" keeps the rows of A that have no B: "FROM (A) LEFT JOIN B ON A.x = B.y".
            Dim Join As Match = Regex.Match(SQL, "([\w.]+)\s*=\s*((\w+)\.\w+)\s*\(\+\)")
            If Join.Success Then
                Dim Outer As String = Join.Groups(3).Value
                Dim Condition As String = Join.Groups(1).Value & " = " & Join.Groups(2).Value
                SQL = SQL.Remove(Join.Index, Join.Length).Insert(Join.Index, "1 = 1")
                SQL = Regex.Replace(SQL, "\bfrom\s+(.*?)\s+where\b",
                    Function(From As Match)
                        Dim Tables As New List(Of String)(Regex.Split(From.Groups(1).Value.Trim(), "\s*,\s*"))
                        Dim OuterTable As String = Tables.Find(Function(Table) Regex.IsMatch(Table, "^" & Outer & "\b|\s" & Outer & "$", RegexOptions.IgnoreCase))
                        Tables.Remove(OuterTable)
                        Return "from (" & String.Join(", ", Tables) & ") LEFT JOIN " & OuterTable & " ON " & Condition & " where"
                    End Function, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
            Return SQL
        End Function

    End Class

    ''' <summary>The database's parameters, by name; removing a name that is not there is an error.</summary>
    Public Class OraParameters

        Private ReadOnly m_Items As New Dictionary(Of String, OraParameter)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal Name As String) As OraParameter
            Get
                Return m_Items(Name)
            End Get
        End Property

        Public Function Add(ByVal Name As String, ByVal Value As Object, ByVal IOType As Integer) As OraParameter
            Dim Parameter As New OraParameter With {.Value = Value, .IOType = IOType}
            m_Items.Add(Name, Parameter)
            Return Parameter
        End Function

        Public Sub Remove(ByVal Name As String)
            If Not m_Items.Remove(Name) Then Throw New ArgumentException("No parameter named " & Name)
        End Sub

        Friend ReadOnly Property Names As IEnumerable(Of String)
            Get
                Return m_Items.Keys
            End Get
        End Property

    End Class

    Public Class OraParameter
        Public Property Value As Object
        Public Property IOType As Integer
        Public Property ServerType As Integer
    End Class

    ''' <summary>
    ''' The rows of a query, with a current row. A field object reads the current row, so one taken
    ''' once follows MoveNext.
    ''' </summary>
    Public Class OraDynaset

        Private ReadOnly m_Rows As New List(Of Object())
        Private m_Position As Integer

        Public ReadOnly Property Fields As OraFields

        Friend Sub New(ByVal Reader As MySqlDataReader)
            Dim Names(Reader.FieldCount - 1) As String
            For Index As Integer = 0 To Reader.FieldCount - 1
                Names(Index) = Reader.GetName(Index)
            Next
            Do While Reader.Read()
                Dim Row(Reader.FieldCount - 1) As Object
                Reader.GetValues(Row)
                m_Rows.Add(Row)
            Loop
            Fields = New OraFields(Me, Names)
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return m_Position >= m_Rows.Count
            End Get
        End Property

        Public Sub DbMoveFirst()
            m_Position = 0
        End Sub

        Public Sub MoveNext()
            If Not EOF Then m_Position += 1
        End Sub

        Friend Function Value(ByVal Index As Integer) As Object
            If EOF Then Throw New InvalidOperationException("No current record")
            Return m_Rows(m_Position)(Index)
        End Function

    End Class

    Public Class OraFields

        Private ReadOnly m_Dynaset As OraDynaset
        Private ReadOnly m_Names() As String

        Friend Sub New(ByVal Dynaset As OraDynaset, ByVal Names() As String)
            m_Dynaset = Dynaset
            m_Names = Names
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Names.Length
            End Get
        End Property

        ''' <summary>A field by position, or by name without regard to case.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As OraField
            Get
                If TypeOf Index Is String Then
                    Dim Name As String = Index
                    Index = Array.FindIndex(m_Names, Function(Candidate) String.Equals(Candidate, Name, StringComparison.OrdinalIgnoreCase))
                    If Index < 0 Then Throw New ArgumentException("No field named " & Name)
                End If
                Return New OraField(m_Dynaset, Index)
            End Get
        End Property

    End Class

    Public Class OraField

        Private ReadOnly m_Dynaset As OraDynaset
        Private ReadOnly m_Index As Integer

        Friend Sub New(ByVal Dynaset As OraDynaset, ByVal Index As Integer)
            m_Dynaset = Dynaset
            m_Index = Index
        End Sub

        ''' <summary>The field in the current row; SQL NULL is DBNull.</summary>
        Public ReadOnly Property Value As Object
            Get
                Return m_Dynaset.Value(m_Index)
            End Get
        End Property

    End Class

End Namespace
