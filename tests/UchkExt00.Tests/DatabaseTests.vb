''' <summary>The dialog's reads of the user's name and terminal, through the stand-in handed in as the host does.</summary>
Public Class DatabaseTests

    <Fact>
    Public Sub UserNameAndTerminalWithAndWithoutRows()
        Host.Library("TANAKA")
        Using Dialog As New UchkExt00.frmDelChgReason()
            Assert.Equal({"田中 太郎", "12"}, {Dialog.GetUserName("TANAKA"), Dialog.GetTermNo("TANAKA")})
            ' GUEST's person has no row: the outer join keeps the user, with the name blank.
            Assert.Equal({"", "0"}, {Dialog.GetUserName("GUEST"), Dialog.GetTermNo("GUEST")})
            Assert.Equal({" ", "0"}, {Dialog.GetUserName("NOBODY"), Dialog.GetTermNo("NOBODY")})
        End Using
    End Sub

End Class
