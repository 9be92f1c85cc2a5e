''' <summary>[header] 見出しの入力・名称・検索、伝票番号の Enter で伝票を始める。</summary>
Public Class HeaderTests

    Private Const C_COUNTER As String = "SELECT CNTNO FROM COUNTER WHERE KAISYA = 1 AND CNTKEY = 'SIRTZ_DENP'"

    '空の伝票番号は次の番号を取り (同じ番号は二度出ない)、キーを固めて明細の 1 行目へ
    <Fact>
    Public Sub EnterInSlipNumber_StartsSlipAtFirstRow()
        Using GuardSlips()
            RunScreen(
                Sub(frm)
                    Dim lngNext As Long = DbInt(C_COUNTER) + 1
                    StartSlip(frm, "1", "")
                    Assert.Equal(lngNext.ToString, frm.txtDenp.Text)
                    Assert.Equal("東京商事", frm.lblSiireNM.Text)
                    Assert.Equal(1, frm.mrsMeisai.RowCount)
                    Assert.Equal("JAN", frm.mrsMeisai.CurrentCell.Name)
                    Assert.False(frm.txtTenpo.Enabled Or frm.txtSiire.Enabled Or frm.cboKUBUN.Enabled)
                    Assert.True(frm.txtTAX.Enabled And frm.txtUnsou.Enabled)
                    Assert.True(frm.CntFP.mcntFPintF_FUNC(12))

                    PressF(frm, 3)
                    Assert.Equal(0, frm.mrsMeisai.RowCount)
                    StartSlip(frm, "1", "")
                    Assert.Equal((lngNext + 1).ToString, frm.txtDenp.Text)
                End Sub)
        End Using
    End Sub

    '同じキー (店舗・区分・仕入先・伝票日付・番号) の伝票があれば断る。仕入先が違えば別の伝票
    <Fact>
    Public Sub SameNumberOnSameKey_Refused()
        Using GuardSlips()
            RunScreen(
                Sub(frm)
                    RegisterSlip(frm, "990001", False, "4901234500013", "1")
                    StartSlip(frm, "1", "990001")
                    Assert.Contains(Seen, Function(s) s.Contains("既にこの伝票はあります"))
                    Assert.Equal(0, frm.mrsMeisai.RowCount)
                    Assert.True(frm.txtSiire.Enabled)

                    StartSlip(frm, "2", "990001")
                    Assert.Equal(1, frm.mrsMeisai.RowCount)
                End Sub)
        End Using
    End Sub

    '名称: コード・コンボ・Home の検索画面 (表示の度にその時のマスター)。未登録と内税
    <Fact>
    Public Sub Names_ByCodeComboAndSearch()
        RunScreen(
            Sub(frm)
                frm.cboSiire.SelectedIndex = 2
                CallPrivate(frm, "cboSiire_SelectionChangeCommitted", frm.cboSiire, EventArgs.Empty)
                Assert.Equal("3", frm.txtSiire.Text)
                Assert.Equal("名古屋トレーディング", frm.lblSiireNM.Text)
                Assert.Equal("内税", frm.lblSOUGAKU.Text)
                Assert.False(frm.txtTAX.Enabled)

                frm.txtSiire.Text = "9"
                CallPrivate(frm, "txtSiire_Validated", frm.txtSiire, EventArgs.Empty)
                Assert.Equal("未登録", frm.lblSiireNM.Text)
                Assert.Equal("", frm.lblSOUGAKU.Text)

                DriveDialogs(Function(f) PickRow(f, "NM", "大阪物産"), Function(f) PickRow(f, "NM", "駅前店"))
                CallPrivate(frm, "txtSiire_KeyDown", frm.txtSiire, New KeyEventArgs(Keys.Home))
                Assert.Equal("2", frm.txtSiire.Text)
                Assert.Equal("大阪物産", frm.lblSiireNM.Text)
                CallPrivate(frm, "txtTenpo_KeyDown", frm.txtTenpo, New KeyEventArgs(Keys.Home))
                Assert.Equal("2", frm.txtTenpo.Text)
                Assert.Equal("駅前店", frm.lblTenpoNM.Text)

                frm.txtTenpo.Text = "9"
                CallPrivate(frm, "txtTenpo_Validated", frm.txtTenpo, EventArgs.Empty)
                Assert.Equal("未登録", frm.lblTenpoNM.Text)
                frm.txtDenp.Text = "990002"
                CallPrivate(frm, "txtDenp_KeyDown", frm.txtDenp, New KeyEventArgs(Keys.Enter))
                Assert.Contains(Seen, Function(s) s.Contains("店舗番号の登録がありません"))
                Assert.Equal(0, frm.mrsMeisai.RowCount)
                Assert.DoesNotContain(Seen, Function(s) s.StartsWith("not handled") OrElse s.StartsWith("dialog error"))
            End Sub)
    End Sub

    '日付: カレンダーで選んだ日、ロック日以前の拒否、±ヶ月の警告 (設定はシステム設定から)
    <Fact>
    Public Sub Dates_CalendarLockAndMonthsWarning()
        RunScreen(
            Sub(frm)
                Dim dtmPick As Date = Today.AddDays(-3)
                DriveDialogs(Function(f)
                                 Dim cal As MonthCalendar = FindAll(Of MonthCalendar)(f).First()
                                 cal.SetDate(dtmPick)
                                 CallPrivate(cal, "OnDateSelected", New DateRangeEventArgs(dtmPick, dtmPick))
                                 Return True
                             End Function)
                CallPrivate(frm, "txtSDate_KeyDown", frm.txtSDate, New KeyEventArgs(Keys.Home))
                Assert.Equal(dtmPick.ToString("yyyy/MM/dd"), frm.txtSDate.Text)

                gblnEnableLockDate_SDate = True
                gintLockDate = CInt(Today.AddDays(-10).ToString("yyyyMMdd"))
                frm.txtSDate.Text = Today.AddDays(-10).ToString("yyyy/MM/dd")
                CallPrivate(frm, "txtSDate_Validated", frm.txtSDate, EventArgs.Empty)
                Assert.Contains(Seen, Function(s) s.Contains("仕入ロック日 " & Today.AddDays(-10).ToString("yyyy/MM/dd") & " 以前は入力出来ません"))
                Seen.Clear()
                frm.txtSDate.Text = Today.AddDays(-9).ToString("yyyy/MM/dd")
                CallPrivate(frm, "txtSDate_Validated", frm.txtSDate, EventArgs.Empty)
                Assert.Empty(Seen)

                frm.txtDDate.Text = Today.AddMonths(-4).ToString("yyyy/MM/dd")
                CallPrivate(frm, "txtDDate_Validated", frm.txtDDate, EventArgs.Empty)
                Assert.Contains(Seen, Function(s) s.Contains("入力の伝票日付が本日より ３ヶ月以上違います"))
            End Sub)
    End Sub

End Class
