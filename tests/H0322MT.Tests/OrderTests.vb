''' <summary>発注伝票を新規の伝票に読み込み、登録で入荷数を発注に付ける。</summary>
Public Class OrderTests

    '無い番号は断る。F11 で未入荷の発注を選ぶと見出しと残数の行 (タグも) が入り、F12 で入荷数・完了日が付き、
    'Enter でもう一度読むと残りだけ (入荷済の行は取消で選べない)。検索の数量・未入荷は自社の行だけ (他社の同じ SEQ の行は見ない)
    <Fact>
    Public Sub LoadOrder_RegisterBooksReceipt()
        Using New GuardSlips
            RunScreen(Sub(frm)
                ' An unknown order number is refused and loads no lines.
                EnterOrder(frm, "777")
                Assert.Contains(Seen, Function(s) s.Contains("この発注伝票はありません"))
                Assert.Equal(0, frm.mrsMeisai.RowCount)

                ' A line of another company with the same SEQ. Its quantity of 5 must not show up
                ' in the list's quantity for order 500.
                DbExec("INSERT INTO HACYM (KAISYA, SEQ, GYO, KOSU, DKIN) VALUES (2, 1, 1, 5, 100)")
                Dim strKosu As String = ""
                DriveDialogs(Function(f)
                                 ' Reads the list's quantity for order 500 before picking it.
                                 For Each drv As DataRowView In CType(FindAll(Of DataGridView)(f).First().DataSource, DataTable).DefaultView
                                     If CInt(drv("DENP")) = 500 Then strKosu = CDec(drv("KOSU")).ToString("0")
                                 Next
                                 Return PickRow(f, "DENP", 500)
                             End Function)
                PressF(frm, 11)
                Assert.Equal("28", strKosu)
                Assert.Equal("500:1:東京商事", frm.txtH_Denp.Text & ":" & frm.txtSiire.Text & ":" & frm.lblSiireNM.Text)
                ' Three order lines plus the empty entry row.
                Assert.Equal(4, frm.mrsMeisai.RowCount)
                ' These are the quantities still to be received, not the ordered quantities.
                Assert.Equal("10 4 12", String.Join(" ", Enumerable.Range(1, 3).Select(Function(i) gudtMeisai(i).decKOSU.ToString("0"))))
                ' 23,200 at 10% gives 2,320.
                Assert.Equal("23,200 2,320", frm.lblTDkei.Text & " " & frm.txtTAX.Text)
                Assert.False(frm.txtH_Denp.Enabled Or frm.txtSiire.Enabled)
                ' Captured now, because registering clears the grid. It is checked further down.
                Dim strTag As String = gudtMeisai(1).intLABELNO & ":" & gudtMeisai(1).decTAGKOSU.ToString("0") & ":" & gudtMeisai(1).intCM1

                ' Only 7 of the 10 remaining on the first line are received.
                Assert.True(EnterCell(frm, 0, "KOSU", "7"))
                EnterDenp(frm, "990301")
                PressF(frm, 12)
                Assert.Contains("を新規登録しました", frm.CntFP.mcntFPstrMsg)
                Dim strToday As String = Today.ToString("yyyyMMdd")
                Assert.Equal("1:7:0:990301 2:6:" & strToday & ":990301 3:12:" & strToday & ":990301",
                             DbRows("SELECT GYO, SIKOSU, SIENDDATE, SIDENP FROM HACYM WHERE KAISYA = 1 AND SEQ = 1 ORDER BY GYO"))

                EnterOrder(frm, "500")
                Assert.Equal("3:0 0:1 0:1", String.Join(" ", Enumerable.Range(1, 3).Select(
                    Function(i) gudtMeisai(i).decKOSU.ToString("0") & ":" & gudtMeisai(i).intchkDelete)))
                Assert.False(frm.mrsMeisai.Rows(1).Selectable)
                ' Only the open line counts toward the total.
                Assert.Equal("3,000", frm.lblTDkei.Text)

                '発注 1 行目のタグ (ラベル 1、10 枚、コメント 2)
                Assert.Equal("1:10:2", strTag)

                '全部入荷済の発注は、他社に同じ SEQ の未入荷行があっても F11 の一覧に出ない
                PressF(frm, 3)
                DbExec("UPDATE HACYM SET SIKOSU = KOSU WHERE KAISYA = 1 AND SEQ = 1")
                Dim blnListed As Boolean = True
                ' The step records whether order 500 is listed and then closes the list itself.
                DriveDialogs(Function(f)
                                 blnListed = CType(FindAll(Of DataGridView)(f).First().DataSource, DataTable).Select("DENP = 500").Length > 0
                                 f.DialogResult = DialogResult.Cancel
                                 Return True
                             End Function)
                PressF(frm, 11)
                Assert.False(blnListed)
            End Sub)
        End Using
    End Sub

End Class
