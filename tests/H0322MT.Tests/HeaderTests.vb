''' <summary>見出しの入力・名称・検索、伝票番号の Enter で伝票を始める。</summary>
Public Class HeaderTests

    '空の伝票番号は次の番号。キーを固め、税・運送費を開け、明細の 1 行目へ
    <Fact>
    Public Sub EnterInSlipNumber_StartsSlipAtFirstRow()
        Using New GuardSlips
            RunScreen(Sub(frm)
                ' The blank number must become the SIRTZ_DENP counter plus 1, e.g. 41 when the
                ' counter holds 40.
                Dim lngNext As Long = DbInt("SELECT CNTNO FROM COUNTER WHERE KAISYA = 1 AND CNTKEY = 'SIRTZ_DENP'") + 1
                StartSlip(frm, "1", "")
                Assert.Equal(lngNext.ToString, frm.txtDenp.Text)
                Assert.Equal("東京商事", frm.lblSiireNM.Text)
                Assert.Equal(1, frm.mrsMeisai.RowCount)
                Assert.Equal("JAN", frm.mrsMeisai.CurrentCell.Name)
                ' With Boolean operands VB's Or and And evaluate both sides; all three key fields
                ' must be disabled, and tax, freight and F12 all enabled.
                Assert.False(frm.txtTenpo.Enabled Or frm.txtSiire.Enabled Or frm.cboKUBUN.Enabled)
                Assert.True(frm.txtTAX.Enabled And frm.txtUnsou.Enabled And frm.CntFP.mcntFPintF_FUNC(12))
            End Sub)
        End Using
    End Sub

    '同じキー (店舗・区分・仕入先・伝票日付・番号) の伝票があれば断る。仕入先が違えば別の伝票
    <Fact>
    Public Sub SameNumberOnSameKey_Refused()
        Using New GuardSlips
            RunScreen(Sub(frm)
                RegisterSlip(frm, "990001", False, "4901234500013", "1")
                StartSlip(frm, "1", "990001")
                ' The refusal is seen only through the recorded messages in Seen, and the grid
                ' stays at 0 rows.
                Assert.Contains(Seen, Function(s) s.Contains("既にこの伝票はあります"))
                Assert.Equal(0, frm.mrsMeisai.RowCount)
                ' Same number but supplier 2 is a different key, so the slip starts.
                StartSlip(frm, "2", "990001")
                Assert.Equal(1, frm.mrsMeisai.RowCount)
            End Sub)
        End Using
    End Sub

    '名称: コンボ (内税)、未登録、Home の検索 (表示の度にその時のマスター)、未登録の店舗は Enter で断る
    <Fact>
    Public Sub Names_ByComboCodeAndSearch()
        RunScreen(Sub(frm)
            frm.cboSiire.SelectedIndex = 2
            ' Setting SelectedIndex in code does not raise SelectionChangeCommitted in Windows
            ' Forms, so the handler is called directly.
            CallPrivate(frm.cboSiire, "OnSelectionChangeCommitted", EventArgs.Empty)
            Assert.Equal("3:名古屋トレーディング:内税", frm.txtSiire.Text & ":" & frm.lblSiireNM.Text & ":" & frm.lblSOUGAKU.Text)
            ' An inner-tax supplier disables the tax box.
            Assert.False(frm.txtTAX.Enabled)
            frm.txtSiire.Text = "9"
            ' Changing Text does not validate; OnValidated is called so the name lookup runs for
            ' the unregistered code 9.
            CallPrivate(frm.txtSiire, "OnValidated", EventArgs.Empty)
            Assert.Equal("未登録:", frm.lblSiireNM.Text & ":" & frm.lblSOUGAKU.Text)

            ' Both picks are queued and consumed in order: the first by Home on the supplier box,
            ' the second by Home on the store box.
            DriveDialogs(Function(f) PickRow(f, "NM", "大阪物産"), Function(f) PickRow(f, "NM", "駅前店"))
            PressKey(frm.txtSiire, Keys.Home)
            Assert.Equal("2:大阪物産", frm.txtSiire.Text & ":" & frm.lblSiireNM.Text)
            PressKey(frm.txtTenpo, Keys.Home)
            Assert.Equal("2:駅前店", frm.txtTenpo.Text & ":" & frm.lblTenpoNM.Text)

            frm.txtTenpo.Text = "9"
            CallPrivate(frm.txtTenpo, "OnValidated", EventArgs.Empty)
            Assert.Equal("未登録", frm.lblTenpoNM.Text)
            ' With unregistered store 9 the number is refused and no rows appear, and Seen must
            ' hold no entry beginning with "dialog:".
            EnterDenp(frm, "990002")
            Assert.Contains(Seen, Function(s) s.Contains("店舗番号の登録がありません"))
            Assert.Equal(0, frm.mrsMeisai.RowCount)
            Assert.DoesNotContain(Seen, Function(s) s.StartsWith("dialog:"))
        End Sub)
    End Sub

    '店舗固定 (共通設定の固定店舗): 起動時も F6 の後もその店舗のままで、入力できない
    <Fact>
    Public Sub FixedStore_KeptAtStartAndAfterF6()
        Using New KeepSettings
            SetCommonSetting("XmlKoteiTenpo", "2")
            RunScreen(Sub(frm)
                Assert.Equal("2:駅前店:False", frm.txtTenpo.Text & ":" & frm.lblTenpoNM.Text & ":" & frm.txtTenpo.Enabled)
                ' After F7 and then F6 the fixed store must still be in place.
                PressF(frm, 7)
                PressF(frm, 6)
                Assert.Equal("2:駅前店", frm.txtTenpo.Text & ":" & frm.lblTenpoNM.Text)
            End Sub)
        End Using
    End Sub

    '日付: カレンダーで選んだ日が入る。±3ヶ月 (システム設定) を超えると警告
    <Fact>
    Public Sub Dates_CalendarAndMonthsWarning()
        RunScreen(Sub(frm)
            Dim dtmPick As Date = Today.AddDays(-3)
            DriveDialogs(Function(f)
                             ' SetDate alone raises DateChanged, not DateSelected, so
                             ' OnDateSelected is called to stand for the user's pick.
                             FindAll(Of MonthCalendar)(f).First().SetDate(dtmPick)
                             CallPrivate(FindAll(Of MonthCalendar)(f).First(), "OnDateSelected", New DateRangeEventArgs(dtmPick, dtmPick))
                             Return True
                         End Function)
            PressKey(frm.txtSDate, Keys.Home)
            Assert.Equal(dtmPick.ToString("yyyy/MM/dd"), frm.txtSDate.Text)

            ' Four months back is past the three-month limit, so the warning must be recorded.
            frm.txtDDate.Text = Today.AddMonths(-4).ToString("yyyy/MM/dd")
            CallPrivate(frm.txtDDate, "OnValidated", EventArgs.Empty)
            Assert.Contains(Seen, Function(s) s.Contains("入力の伝票日付が本日より ３ヶ月以上違います"))
        End Sub)
    End Sub

End Class
