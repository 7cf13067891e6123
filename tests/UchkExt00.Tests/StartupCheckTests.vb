''' <summary>UchkExt00.Uchkext00 as the host calls it when a program starts or changes facility.</summary>
Public Class StartupCheckTests

    ''' <summary>
    ''' These fields receive the outputs of the most recent Check call, so each test asserts on them
    ''' after calling Check.
    ''' </summary>
    Private Code, Msg, SakiFac, SakiPGID, SakiPGNM As String

    Private Sub Check(ByVal User As String, ByVal Facility As String, ByVal Program As String, ByVal CallingPoint As String,
                      ByVal Session As Object, ByVal Database As Object)
        ' Outputs are reset before every call; SakiPGID and SakiPGNM start as "x" so that an
        ' expected "" proves the call itself cleared them.
        Code = "" : Msg = "" : SakiFac = "" : SakiPGID = "x" : SakiPGNM = "x"
        ' The argument order differs from Check's own: CallingPoint goes after Session and
        ' Database.
        Call New UchkExt00.UchkExt00().Uchkext00(User, Facility, Program, Session, Database, CallingPoint, Code, Msg, SakiFac, SakiPGID, SakiPGNM)
    End Sub

    <Fact>
    Public Sub BlankFacilityAtStartPassesWithoutDatabase()
        ' The session and database are Nothing here, so a "0000" result shows that a blank
        ' facility at "ST" passes without using either.
        Check("TANAKA", " ", "MSTITEM", "ST", Nothing, Nothing)
        Assert.Equal("0000", Code)
    End Sub

    <Fact>
    Public Sub FacilityChangeMovesProcessRowsAndPasses()
        Dim Session As Object = Nothing, Database As Object = Nothing
        Host.Open(Session, Database)
        ' The program name goes in lowercase, but SakiPGID comes back uppercased and SakiPGNM
        ' gains ".EXE".
        Check("SMITH", "F03", "mstcust", "FC", Session, Database)
        Assert.Equal({"0000", "", "MSTCUST", "MSTCUST.EXE"}, {Code, Msg, SakiPGID, SakiPGNM})
        Assert.Equal("F03", Host.Rows("SELECT I_FAC_CD FROM T_PROCESS_CTL_MS WHERE I_USER_ID = @p0 AND I_EXE_NAME = @p1", "SMITH", "MSTCUST.EXE")(0)(0))
        ' A row stored without .EXE matches too, and a second call on the same database works.
        Check("TANAKA", "F03", "MSTCUST", "ST", Session, Database)
        ' For this second user the expected SakiPGNM has no ".EXE" suffix.
        Assert.Equal({"0000", "MSTCUST", "MSTCUST"}, {Code, SakiPGID, SakiPGNM})
    End Sub

    <Fact>
    Public Sub UserWithoutProcessRowIsRefused()
        Dim Session As Object = Nothing, Database As Object = Nothing
        Host.Open(Session, Database)
        Check("NOBODY", "F01", "MSTITEM", "SG", Session, Database)
        ' A refusal gives "0001" and empties both names that were seeded as "x".
        Assert.Equal({"0001", "", "", ""}, {Code, Msg, SakiPGID, SakiPGNM})
    End Sub

    <Fact>
    Public Sub FailedCheckGives0012AndLeavesNoParameters()
        ' This database lacks the package the check relies on, so the server-side call fails.
        Host.Execute("CREATE DATABASE IF NOT EXISTS uchkext00_bare")
        Dim Session As Object = Nothing, Database As Object = Nothing
        ' Host.Service is split as "server/database", and the bare database replaces the part
        ' after the slash.
        Host.Open(Session, Database, Host.Service.Split("/"c)(0) & "/uchkext00_bare")
        Check("TANAKA", "F01", "MSTITEM", "P1", Session, Database)
        Assert.Equal("0012", Code)
        ' The message has two parts joined by a carriage return: a text naming UCHK00, then the
        ' server's last error text.
        Dim Parts() As String = Msg.Split(Chr(13))
        Assert.Equal(2, Parts.Length)
        Assert.Contains("UCHK00", Parts(0))
        Assert.Equal(Session.LastServerErrText(), Parts(1))
        ' The same database object, now on the database that has the package.
        Database.DbExecuteSQL("USE " & Host.Service.Split("/"c)(1))
        ' The check passes again on the same objects, so the earlier failure left them usable.
        Check("SMITH", "F02", "MSTITEM", "P9", Session, Database)
        Assert.Equal({"0000", "MSTITEM"}, {Code, SakiPGID})
    End Sub

    <Fact>
    Public Sub PrintCallWritesAuditWithCaptionOrNoName()
        Dim Session As Object = Nothing, Database As Object = Nothing
        Host.Open(Session, Database)
        ' Old audit rows for both programs are removed so that exactly two rows remain.
        Host.Execute("DELETE FROM T_PRINT_AUDIT WHERE I_EXE_NAME IN (@p0, @p1)", "MSTITEM", "RPTSALES")
        Check("TANAKA", "F01", "MSTITEM", "P1", Session, Database)
        Check("GUEST", "F01", "RPTSALES", "P1", Session, Database)
        Assert.Equal("0000", Code)
        Dim Audit = Host.Rows("SELECT I_FAC_CD, I_PRCS_CLS, I_TERM_NO, I_TERM_NAME, I_OPERATOR_CD, I_OPERATOR_DESC, I_PRCS_DATE, I_PRCS_TIME, I_EXE_NAME, I_EXE_CAPTION " &
                              "FROM T_PRINT_AUDIT WHERE I_EXE_NAME IN (@p0, @p1) ORDER BY I_EXE_NAME", "MSTITEM", "RPTSALES")
        Assert.Equal(2, Audit.Count)
        ' The expected terminal name is this machine's host name in upper case.
        Dim Machine As String = Net.Dns.GetHostName().ToUpper()
        Assert.Equal({"F01", "01", "12", Machine, "TANAKA", "田中 太郎", Today.ToString("yyyyMMdd"), "MSTITEM", "品目マスタメンテナンス"},
                     {Audit(0)(0), Audit(0)(1), CStr(Audit(0)(2)), Audit(0)(3), Audit(0)(4), Audit(0)(5), CDate(Audit(0)(6)).ToString("yyyyMMdd"), Audit(0)(8), Audit(0)(9)})
        Assert.Matches("^\d\d:\d\d:\d\d$", CStr(Audit(0)(7)))
        ' Rows are ordered by program name, so MSTITEM comes first; GUEST gets terminal 0 and "No
        ' Name" as both operator description and caption.
        Assert.Equal({"0", "GUEST", "No Name", "No Name"}, {CStr(Audit(1)(2)), Audit(1)(4), Audit(1)(5), Audit(1)(9)})
    End Sub

End Class
