Public Class DialogTests

    <Fact>
    Public Sub OpensWithoutDatabaseInJapanese()
        Dim Texts As New Dictionary(Of String, String)
        For Each Flag As String In {"00", "01"}
            Host.Library("TANAKA", Flag, Connected:=False)
            Host.ShowReason(Host.Upon("frmDelChgReason",
                Sub(Dialog)
                    Texts("Form") = Dialog.Text
                    Texts("L_REASON") = Dialog.Controls("L_REASON").Text
                    Texts("I_REASON") = Dialog.Controls("I_REASON").Text
                    Texts("Cancel" & Flag) = Dialog.Controls("cmdCancel").Enabled.ToString()
                    Dialog.Dispose()
                End Sub))
        Next
        Assert.Equal("変更・削除理由入力", Texts("Form"))
        Assert.Equal("理由", Texts("L_REASON"))
        Assert.Equal("", Texts("I_REASON"))
        Assert.Equal("True", Texts("Cancel00"))
        Assert.Equal("False", Texts("Cancel01"))
    End Sub

End Class
