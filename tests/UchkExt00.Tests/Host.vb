Imports System.Reflection
Imports MySqlConnector
Imports OracleInProcServer

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The host program's part for the tests: the database objects handed in through UchkExt00's
''' properties, a modal dialog driven from a timer, and parameterised reads of the rows.
''' </summary>
Friend Module Host

    Friend ReadOnly Service As String = If(Environment.GetEnvironmentVariable("UCHKEXT00_SERVICE"), "127.0.0.1:3307/uchkext00")

    Friend Sub Open(ByRef Session As Object, ByRef Database As Object, Optional ByVal DatabaseService As String = Nothing)
        Session = New OraSession()
        Database = Session.OpenDatabase(If(DatabaseService, Service), "root/", 0)
    End Sub

    ''' <summary>Hands a new session and database, the user, the language and the flag to the library.</summary>
    Friend Function Library(ByVal User As String, Optional ByVal RequiredInput As String = "00", Optional ByVal Connected As Boolean = True) As UchkExt00.UchkExt00
        Dim Session As Object = Nothing, Database As Object = Nothing
        If Connected Then Open(Session, Database)
        Return New UchkExt00.UchkExt00 With {.SetOraSession = Session, .SetOraDatabase = Database,
            .SetPronesUser = User, .SetUserLang = "JA", .SetRequiredInput = RequiredInput}
    End Function

    Private Function Connection() As MySqlConnection
        Dim Parts() As String = Service.Split(":"c, "/"c)
        Dim Opened As New MySqlConnection(New MySqlConnectionStringBuilder With {.Server = Parts(0), .Port = CUInt(Parts(1)), .Database = Parts(2), .UserID = "root"}.ConnectionString)
        Opened.Open()
        Return Opened
    End Function

    Private Function Command(ByVal Opened As MySqlConnection, ByVal SQL As String, ByVal Values() As Object) As MySqlCommand
        Dim Made As New MySqlCommand(SQL, Opened)
        For Index As Integer = 0 To Values.Length - 1
            Made.Parameters.AddWithValue("@p" & Index, Values(Index))
        Next
        Return Made
    End Function

    ''' <summary>The rows of a parameterised query (@p0, @p1, ...).</summary>
    Friend Function Rows(ByVal SQL As String, ByVal ParamArray Values() As Object) As List(Of Object())
        Rows = New List(Of Object())
        Using Opened As MySqlConnection = Connection(), Reader As MySqlDataReader = Command(Opened, SQL, Values).ExecuteReader()
            Do While Reader.Read()
                Dim Row(Reader.FieldCount - 1) As Object
                Reader.GetValues(Row)
                Rows.Add(Row)
            Loop
        End Using
    End Function

    Friend Function Execute(ByVal SQL As String, ByVal ParamArray Values() As Object) As Integer
        Using Opened As MySqlConnection = Connection()
            Return Command(Opened, SQL, Values).ExecuteNonQuery()
        End Using
    End Function

    Private Failure As Exception

    ''' <summary>
    ''' Runs Action (which shows a dialog) inside a message loop. Each tick hands the open forms, one
    ''' by one, to the next step until the step takes one. A form still open when the steps are
    ''' done, or after a failure, is dismissed, and that fails the run.
    ''' </summary>
    Friend Sub Drive(ByVal Action As Action, ByVal ParamArray Steps() As Func(Of Form, Boolean))
        Dim Main As New Form With {.ShowInTaskbar = False, .StartPosition = FormStartPosition.Manual, .Location = New Drawing.Point(-2000, -2000)}
        Dim Started As Boolean = False, Finished As Boolean = False
        Dim Taken As Integer = 0
        Dim Left As New List(Of String)
        Dim Deadline As Date = Now.AddSeconds(30)
        Failure = Nothing
        Using Ticker As New Timer With {.Interval = 100}
            AddHandler Ticker.Tick,
                Sub()
                    If Finished OrElse Not Main.IsHandleCreated Then Return
                    If Not Started Then
                        Started = True
                        Main.BeginInvoke(New Action(Sub()
                                                        Guard(Action)
                                                        Finished = True
                                                        Application.ExitThread()
                                                    End Sub))
                        Return
                    End If
                    For Each Shown As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If Shown Is Main OrElse Not Shown.Visible Then Continue For
                        If Failure Is Nothing AndAlso Taken < Steps.Length AndAlso Now < Deadline Then
                            If Guard(Function() Steps(Taken)(Shown)) Then Taken += 1 : Return
                        Else
                            Left.Add(Shown.Name & ": " & Shown.Text)
                            If Shown.GetType().Name = "MessageBoxForm" Then
                                Shown.Controls.OfType(Of Button)().First().PerformClick()
                            Else
                                Shown.Dispose()
                            End If
                            Return
                        End If
                    Next
                End Sub
            Ticker.Start()
            Application.Run(Main)
            Main.Dispose()
        End Using
        If Failure IsNot Nothing Then Throw New Exception("The dialog run failed", Failure)
        Assert.Empty(Left)
        Assert.Equal(Steps.Length, Taken)
    End Sub

    ''' <summary>Runs Work, keeping its exception for the test: one thrown into the message loop would hang it.</summary>
    Private Function Guard(ByVal Work As Func(Of Boolean)) As Boolean
        Try
            Return Work()
        Catch ex As Exception
            Failure = If(Failure, ex)
            Return False
        End Try
    End Function

    Private Sub Guard(ByVal Work As Action)
        Guard(Function()
                  Work()
                  Return True
              End Function)
    End Sub

    ''' <summary>A step that answers a message box with the button captioned Button, keeping its text.</summary>
    Friend Function Answer(ByVal Button As String, ByVal Seen As List(Of String)) As Func(Of Form, Boolean)
        Return Function(Shown)
                   If Shown.GetType().Name <> "MessageBoxForm" Then Return False
                   Seen.Add(CStr(Shown.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Shown)))
                   Shown.Controls.OfType(Of Button)().First(Function(Candidate) Candidate.Text = Button).PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>A step on the form named Name, done at once: for checks and for work that opens no box.</summary>
    Friend Function Upon(ByVal Name As String, ByVal Work As Action(Of Form)) As Func(Of Form, Boolean)
        Return Function(Shown)
                   If Shown.Name <> Name Then Return False
                   Work(Shown)
                   Return True
               End Function
    End Function

    ''' <summary>A step on the form named Name, posted to the message loop: for work that may open a box.</summary>
    Friend Function Post(ByVal Name As String, ByVal Work As Action(Of Form)) As Func(Of Form, Boolean)
        Return Upon(Name, Sub(Shown) Shown.BeginInvoke(New Action(Sub() Guard(Sub() Work(Shown)))))
    End Function

    ''' <summary>Raises a control's event as a user's key or mouse would, through its protected On... method.</summary>
    Friend Sub Raise(ByVal Target As Control, ByVal Method As String, ByVal Args As EventArgs)
        Target.GetType().GetMethod(Method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {Args.GetType()}, Nothing).Invoke(Target, {Args})
    End Sub

    ''' <summary>Shows frmDelChgReason modally, as the host does, and runs the steps on it.</summary>
    Friend Sub ShowReason(ByVal ParamArray Steps() As Func(Of Form, Boolean))
        Drive(Sub() Call New UchkExt00.frmDelChgReason().ShowDialog(), Steps)
    End Sub

End Module
