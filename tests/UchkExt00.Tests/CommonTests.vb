''' <summary>The shared text routines of CMSTAT, a module of the library's own, called as the dialogs would call them.</summary>
Public Class CommonTests

    Private Shared Function CMSTAT(ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Return GetType(UchkExt00.UchkExt00).Assembly.GetType("UchkExt00.CMSTAT").GetMethod(Name).Invoke(Nothing, Args)
    End Function

    <Fact>
    Public Sub ReplacementKeepsTheTextAroundLeadingSpaces()
        Assert.Equal(" a%b", CMSTAT("FCHG_String", " a*b", "*", "%"))
    End Sub

    <Fact>
    Public Sub LengthCheckWithoutLimitReturnsTheCleanedText()
        Using Box As New TextBox With {.MaxLength = 0, .Text = "a'b%c"}
            Assert.Equal("abc", CMSTAT("CHK_MAXLength", Box))
            Assert.Equal("abc", Box.Text)
        End Using
    End Sub

End Class
