''' <summary>
''' Example host: does the host program's part for UchkExt00, and no more. It makes the Oracle
''' session and database, hands them to the library with the user, language and required-input
''' flag, runs the startup check and, when it allows the program, shows the reason dialog.
''' </summary>
Module Program

    <STAThread>
    Sub Main(ByVal Args() As String)
        If Args.Length <> 7 Then
            Console.Error.WriteLine("usage: UchkExt00.Example.exe service user facility program calling-point required-input language")
            Console.Error.WriteLine("  service is host:port/database; required-input is 00 or 01")
            Environment.Exit(2)
        End If
        Dim Service As String = Args(0), User As String = Args(1), Facility As String = Args(2), Program As String = Args(3)
        Dim CallingPoint As String = Args(4), RequiredInput As String = Args(5), Language As String = Args(6)

        ' The stand-in's server takes root without a password.
        Dim Session As Object = CreateObject("OracleInProcServer.XOraSession")
        Dim Database As Object = Session.OpenDatabase(Service, "root/", 0)

        Dim Library As New UchkExt00.UchkExt00 With {.SetOraSession = Session, .SetOraDatabase = Database,
            .SetPronesUser = User, .SetUserLang = Language, .SetRequiredInput = RequiredInput}
        Dim Code As String = "", Msg As String = "", SakiFac As String = "", SakiPGID As String = "", SakiPGNM As String = ""
        Library.Uchkext00(User, Facility, Program, Session, Database, CallingPoint, Code, Msg, SakiFac, SakiPGID, SakiPGNM)
        Console.WriteLine("outCode: " & Code)
        Console.WriteLine("outMsg: " & Msg)
        Console.WriteLine("outSakiFac: " & SakiFac)
        Console.WriteLine("outSakiPGID: " & SakiPGID)
        Console.WriteLine("outSakiPGNM: " & SakiPGNM)

        ' As the host does when a master record is deleted or changed.
        If Code = "0000" Then
            Call New UchkExt00.frmDelChgReason().ShowDialog()
        End If
    End Sub

End Module
