''' <summary>frmDelChgReason and its lookup PLS00801, shown modally as the host shows them.</summary>
Public Class DialogTests

    ''' <summary>
    ''' Texts of the message boxes that Host.Answer steps took, in the order they were answered;
    ''' each test checks only its own entries.
    ''' </summary>
    Private ReadOnly Seen As New List(Of String)

    ''' <summary>
    ''' Controls(Name) looks only among the form's direct children, and a name not found there gives
    ''' Nothing, so .Text then throws.
    ''' </summary>
    Private Shared Function Text(ByVal Dialog As Form, ByVal Name As String) As String
        Return Dialog.Controls(Name).Text
    End Function

    ''' <summary>Types Code into the reason box and presses Enter there.</summary>
    Private Shared Function Enter(ByVal Code As String) As Func(Of Form, Boolean)
        ' Posted rather than run at once because Enter may open a message box, such as the one for
        ' an unknown code; run inside the timer tick, that box would block Drive. ChrW(13) is the
        ' Enter key, raised through OnKeyPress so the form's own key handler runs.
        Return Host.Post("frmDelChgReason", Sub(Dialog)
                                                Dialog.Controls("I_REASON").Text = Code
                                                Host.Raise(Dialog.Controls("I_REASON"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                                            End Sub)
    End Function

    ''' <summary>
    ''' Posted for the same reason as Enter: a click may open a message box or the modal lookup.
    ''' </summary>
    Private Shared Function Click(ByVal Form As String, ByVal Button As String) As Func(Of Form, Boolean)
        Return Host.Post(Form, Sub(Shown) CType(Shown.Controls(Button), Button).PerformClick())
    End Function

    ''' <summary>A last step for a dialog that must still be open: the test closes it itself.</summary>
    Private Shared Function StillOpen() As Func(Of Form, Boolean)
        ' Disposing the dialog ends its ShowDialog. Without this step, Drive dismisses the
        ' leftover form itself and then fails on Assert.Empty(Left).
        Return Host.Upon("frmDelChgReason", Sub(Dialog) Dialog.Dispose())
    End Function

    Private Shared Function List(ByVal Lookup As Form) As ListView
        Return CType(Lookup.Controls("Meisai"), ListView)
    End Function

    ''' <summary>
    ''' Reads one column for every row in list order. Index 0 is the item's own text, as in Comp.
    ''' </summary>
    Private Shared Function Column(ByVal Lookup As Form, ByVal Index As Integer) As String()
        Return List(Lookup).Items.Cast(Of ListViewItem)().Select(Function(Item) Item.SubItems(Index).Text).ToArray()
    End Function

    <Fact>
    Public Sub OpensWithoutDatabaseInJapanese()
        Dim Texts As New Dictionary(Of String, String)
        For Each Flag As String In {"00", "01"}
            ' With Connected:=False, the session and database handed to the library are Nothing,
            ' so this shows what the dialog does without a database.
            Host.Library("TANAKA", Flag, Connected:=False)
            Host.ShowReason(Host.Upon("frmDelChgReason",
                Sub(Dialog)
                    Texts("Form") = Dialog.Text
                    Texts("L_REASON") = Text(Dialog, "L_REASON")
                    Texts("I_REASON") = Text(Dialog, "I_REASON")
                    ' Cancel's enabled state is kept per flag: it is enabled for 00 and disabled
                    ' for 01.
                    Texts("Cancel" & Flag) = Dialog.Controls("cmdCancel").Enabled.ToString()
                    Dialog.Dispose()
                End Sub))
        Next
        Assert.Equal({"変更・削除理由入力", "理由", "", "True", "False"},
                     {Texts("Form"), Texts("L_REASON"), Texts("I_REASON"), Texts("Cancel00"), Texts("Cancel01")})
    End Sub

    <Fact>
    Public Sub OpensInTheUsersLanguage()
        Dim Captions As New List(Of String)
        ' Host.Library hands every user the language JA, so the three sets of captions differ by
        ' the user alone. WANG's three captions come back empty, yet the focus still starts on
        ' I_REASON.
        For Each User As String In {"TANAKA", "SMITH", "WANG"}
            Host.Library(User)
            Host.ShowReason(Host.Upon("frmDelChgReason",
                Sub(Dialog)
                    Captions.AddRange({Dialog.Text, Text(Dialog, "L_DETAIL"), Text(Dialog, "cmdCancel"), Dialog.ActiveControl.Name})
                    Dialog.Dispose()
                End Sub))
        Next
        Assert.Equal({"変更・削除理由入力", "詳細", "キャンセル", "I_REASON", "Reason for Change or Deletion", "Detail", "Cancel", "I_REASON", "", "", "", "I_REASON"}, Captions)
    End Sub

    <Fact>
    Public Sub EnterChecksTheReasonCode()
        Dim Found As String = "", Missing As String = ""
        Host.Library("TANAKA")
        ' Each step waits for its form. Answer returns False for any form that is not a message
        ' box, so the second Upon reads the dialog only after the box for 999 is closed.
        Host.ShowReason(Enter("002"),
                        Host.Upon("frmDelChgReason", Sub(Dialog) Found = Text(Dialog, "D_REASON") & "|" & Dialog.ActiveControl.Name),
                        Enter("999"),
                        Host.Answer("OK", Seen),
                        Host.Upon("frmDelChgReason", Sub(Dialog) Missing = Text(Dialog, "D_REASON") & "|" & Dialog.ActiveControl.Name),
                        StillOpen())
        Assert.Equal("取引先からの依頼による変更|I_DETAIL", Found)
        ' After a missing code the description is reset to a single space and the focus returns to
        ' I_REASON, while a found code moves the focus on to I_DETAIL.
        Assert.Equal(" |I_REASON", Missing)
        Assert.Equal({"1005 : 該当するデータがありません。"}, Seen)
    End Sub

    <Fact>
    Public Sub LookupFillsTheChosenCode()
        Dim Shown As New List(Of String)
        Dim Chosen As String = ""
        Host.Library("TANAKA")
        Host.ShowReason(Click("frmDelChgReason", "H_REASON"),
                        Host.Post("PLS00801", Sub(Lookup)
                                                  Shown.AddRange({Lookup.Text, Text(Lookup, "KubunNo"), Text(Lookup, "KubunName"), List(Lookup).Columns(1).Text,
                                                                  String.Join(",", Column(Lookup, 0)), List(Lookup).SelectedItems(0).Text})
                                                  ' Picks the second row, code 002, and double-clicks
                                                  ' it. The lookup then closes and fills both the code
                                                  ' and its description into the dialog.
                                                  List(Lookup).Items(1).Selected = True
                                                  Host.Raise(List(Lookup), "OnDoubleClick", EventArgs.Empty)
                                              End Sub),
                        Host.Upon("frmDelChgReason", Sub(Dialog) Chosen = Text(Dialog, "I_REASON") & "|" & Text(Dialog, "D_REASON") & "|" & Dialog.ActiveControl.Name),
                        StillOpen())
        Assert.Equal({"名称情報検索", "632", "変更・削除理由", "名称", "001,002,003,004", "001"}, Shown)
        Assert.Equal("002|取引先からの依頼による変更|I_DETAIL", Chosen)
    End Sub

    <Fact>
    Public Sub LookupSortsByColumnAndCancelKeepsTheCode()
        Dim Orders As New List(Of String)
        Dim Kept As String = ""
        Host.Library("TANAKA")
        Host.ShowReason(Host.Upon("frmDelChgReason", Sub(Dialog) Dialog.Controls("I_REASON").Text = "001"),
                        Click("frmDelChgReason", "H_REASON"),
                        Host.Upon("PLS00801", Sub(Lookup)
                                                  For Each Time As Integer In {1, 2}
                                                      ' Column 2 is clicked twice. The first click sorts
                                                      ' ascending by its text, and the second reverses
                                                      ' that, as Comp's "DESC" pattern negates the
                                                      ' comparison.
                                                      Host.Raise(List(Lookup), "OnColumnClick", New ColumnClickEventArgs(2))
                                                      Orders.Add(String.Join(",", Column(Lookup, 0)))
                                                  Next
                                              End Sub),
                        Click("PLS00801", "Can"),
                        Host.Upon("frmDelChgReason", Sub(Dialog) Kept = Text(Dialog, "I_REASON")),
                        StillOpen())
        ' By kana: ｶｶｸｶｲﾃｲ, ﾄﾘﾋｷｻｷｲﾗｲ, ﾆｭｳﾘｮｸｱﾔﾏﾘ, ﾊｲﾊﾞﾝ, then the other way.
        Assert.Equal({"003,002,001,004", "004,001,002,003"}, Orders)
        Assert.Equal("001", Kept)
    End Sub

    <Fact>
    Public Sub LookupThatCannotReadShowsTheErrorAndOpens()
        Dim Rows As Integer = -1
        Host.Library("TANAKA")
        ' With the table renamed, the lookup's read fails. The Finally puts it back so the later
        ' tests, which never run in parallel, still find it.
        Host.Execute("RENAME TABLE T_CLS_MS TO T_CLS_MS_AWAY")
        Try
            ' The Answer step comes before the Upon on PLS00801, so the error box is closed before
            ' the lookup is checked; the lookup still opens and lists four rows.
            Host.ShowReason(Click("frmDelChgReason", "H_REASON"),
                            Host.Answer("OK", Seen),
                            Host.Upon("PLS00801", Sub(Lookup) Rows = List(Lookup).Items.Count),
                            Click("PLS00801", "Can"),
                            StillOpen())
        Finally
            Host.Execute("RENAME TABLE T_CLS_MS_AWAY TO T_CLS_MS")
        End Try
        Assert.Matches("(?i)^エラー番号 = +\d+\r\nエラー発生元 = .+\r\nエラー内容\r\n.*T_CLS_MS", Seen(0))
        Assert.Equal(4, Rows)
    End Sub

    <Fact>
    Public Sub OkWritesTheAuditRowAndCloses()
        ' Removes TANAKA's earlier audit rows so that Assert.Single counts only the row this run
        ' writes.
        Host.Execute("DELETE FROM T_CHG_REASON_AUDIT WHERE I_OPERATOR_CD = @p0", "TANAKA")
        Host.Library("TANAKA", "01")
        Host.ShowReason(Host.Upon("frmDelChgReason", Sub(Dialog) Dialog.Controls("I_REASON").Text = "003"),
                        Click("frmDelChgReason", "cmdOK"))
        Dim Audit = Host.Rows("SELECT I_PRCS_CLS, I_TERM_NO, I_TERM_NAME, I_OPERATOR_DESC, I_PRCS_DATE, I_PRCS_TIME, I_PRCS_REASON_CD, I_PRCS_REASON_DESC, I_COM_CODE, I_ENTRY_DATE_TIME " &
                              "FROM T_CHG_REASON_AUDIT WHERE I_OPERATOR_CD = @p0", "TANAKA")
        Assert.Single(Audit)
        ' I_PRCS_DATE must carry no time of day. For example, a value at midnight formats as
        ' yyyyMMdd000000, and the Replace leaves only yyyyMMdd, while any other time leaves extra
        ' digits and fails. I_ENTRY_DATE_TIME is compared only to the day.
        Assert.Equal({"01", "12", Net.Dns.GetHostName(), "田中 太郎", Today.ToString("yyyyMMdd"), "003", " ", " ", Today.ToString("yyyyMMdd")},
                     {Audit(0)(0), Audit(0)(1), Audit(0)(2), Audit(0)(3), CDate(Audit(0)(4)).ToString("yyyyMMddHHmmss").Replace("000000", ""),
                      Audit(0)(6), Audit(0)(7), Audit(0)(8), CDate(Audit(0)(9)).ToString("yyyyMMdd")})
        ' I_PRCS_TIME changes from run to run, so only its form, six digits, is checked.
        Assert.Matches("^\d{6}$", CStr(Audit(0)(5)))
    End Sub

    <Fact>
    Public Sub OkThatCannotWriteShowsTheErrorAndStaysOpen()
        Host.Library("TANAKA")
        Host.Execute("RENAME TABLE T_CHG_REASON_AUDIT TO T_CHG_REASON_AUDIT_AWAY")
        Try
            Host.ShowReason(Host.Upon("frmDelChgReason", Sub(Dialog) Dialog.Controls("I_REASON").Text = "003"),
                            Click("frmDelChgReason", "cmdOK"), Host.Answer("OK", Seen), StillOpen())
        Finally
            Host.Execute("RENAME TABLE T_CHG_REASON_AUDIT_AWAY TO T_CHG_REASON_AUDIT")
        End Try
        Assert.Matches("(?i)T_CHG_REASON_AUDIT", Seen(0))
    End Sub

    <Fact>
    Public Sub OkRefusesABlankRequiredCode()
        Host.Library("TANAKA", "01")
        ' With flag 01, a blank code makes OK show 20627 and keep the dialog open.
        Host.ShowReason(Click("frmDelChgReason", "cmdOK"), Host.Answer("OK", Seen), StillOpen())
        Assert.Equal({"20627 : 理由を入力してください。"}, Seen)
    End Sub

    <Fact>
    Public Sub CancelAsksAndClosesOnYes()
        Host.Library("TANAKA")
        ' No leaves the dialog open for the second Cancel. Yes then closes it, so no StillOpen
        ' step is needed.
        Host.ShowReason(Click("frmDelChgReason", "cmdCancel"), Host.Answer("No", Seen),
                        Click("frmDelChgReason", "cmdCancel"), Host.Answer("Yes", Seen))
        Assert.Equal({"理由の入力を取り消しますか？", "理由の入力を取り消しますか？"}, Seen)
    End Sub

    <Fact>
    Public Sub MessageMissingFromTableComesFromFile()
        Host.Library("SMITH")
        ' Deletes SMITH's table row for message 51110. The expected text is the same wording that
        ' the Finally puts back into the table.
        Host.Execute("DELETE FROM T_MSG_MS WHERE I_MSG_NO = @p0 AND I_LANGUAGE_CLS = @p1", 51110, "01")
        Try
            Host.ShowReason(Click("frmDelChgReason", "cmdCancel"), Host.Answer("Yes", Seen))
        Finally
            Host.Execute("INSERT INTO T_MSG_MS VALUES (@p0, @p1, @p2)", 51110, "01", "Cancel the reason entry?")
        End Try
        Assert.Equal({"Cancel the reason entry?"}, Seen)
    End Sub

End Class
