''' <summary>F7 変更・F8 削除。</summary>
Public Class ChangeDeleteTests

    ''' <summary>
    ''' Lines of one slip by SEQ, BGYO = 0 rows only, in GYO order; the assertions read DbRows'
    ''' result as each row's columns joined by colons and the rows joined by spaces, e.g.
    ''' "1:4901234500013:5".
    ''' </summary>
    Private Const C_LINES As String = "SELECT GYO, JAN, KOSU FROM SITZM WHERE KAISYA = 1 AND SEQ = :SEQ AND BGYO = 0 ORDER BY GYO"

    'F7 (担当者のパスワード、違えばモードはそのまま)、番号 + Enter で読み (発行済のタグは枚数 0)、
    '数量変更・行追加・取消行を F12 で書き直す (発行済のタグは残る)。もう一度読むと変わっている
    <Fact>
    Public Sub F7_ChangeQuantityAddAndDeleteLines()
        ' Both guards are disposed at End Using even when an assertion inside fails.
        Using objGuard As New GuardSlips, objKeep As New KeepSettings
            '担当者 2 (パスワード 1234) で起動し、変更にパスワードを求める設定
            SetCommonSetting("Xml担当者", "2")
            SetCommonSetting("Xml変更Pass", "1")
            '新しいコードは伝票番号と行番号から作る設定
            DbExec("UPDATE SYSTM SET SYSVAL = '2' WHERE KAISYA = 1 AND SYSKEY = 'gintJan1Type'")
            RunScreen(Sub(frm)
                RegisterSlip(frm, "990401", False, "4901234500013", "2", "4901234500051", "1")
                ' The slip's SEQ, not its number, keys the lines and tags queried below.
                Dim intSEQ As Integer = CInt(DbInt("SELECT SEQ FROM SITZ WHERE KAISYA = 1 AND DENP = 990401"))
                DbExec("UPDATE TAGTR SET HDATE = 20261201 WHERE KAISYA = 1 AND DENPNO = 36 AND SEQ = :SEQ AND GYO = 1", "SEQ", intSEQ)

                ' The two dialog actions are consumed in order, one per F7: the wrong password
                ' 1111 leaves the mode at 新規, then 1234, the password of 担当者 2, switches it to 変更.
                DriveDialogs(Function(f) TypePassword(f, "1111"), Function(f) TypePassword(f, "1234"))
                PressF(frm, 7)
                Assert.Equal(処理Mode.新規, genmMode)
                PressF(frm, 7)
                Assert.Equal(処理Mode.変更, genmMode)

                EnterDenp(frm, "990401")
                ' Three rows for a two-line slip: rows 0 and 1 are the lines and row 2 takes a new
                ' line below.
                Assert.Equal(3, frm.mrsMeisai.RowCount)
                Assert.Equal("2,600", frm.lblTDkei.Text)
                Assert.Equal("1:0 1:1", gudtMeisai(1).intLABELNO & ":" & gudtMeisai(1).decTAGKOSU.ToString("0") & " " &
                                        gudtMeisai(2).intLABELNO & ":" & gudtMeisai(2).decTAGKOSU.ToString("0"))

                ' Row 0 goes from 2 to 5, row 1 is marked for deletion and row 2 becomes a new
                ' line; the saved lines are GYO 1 and GYO 3, so the deleted GYO 2 leaves a gap
                ' instead of renumbering.
                Assert.True(EnterCell(frm, 0, "KOSU", "5"))
                ToggleDelete(frm, 1)
                EnterLine(frm, 2, "4901234500044", "3")
                PressF(frm, 12)
                Assert.Equal("伝票番号 :   990401 を変更登録しました。", frm.CntFP.mcntFPstrMsg)
                Assert.Equal("1:4901234500013:5 3:4901234500044:3", DbRows(C_LINES, "SEQ", intSEQ))
                ' TKOSU 8 is the remaining quantities 5 + 3.
                Assert.Equal("8:6500", DbRows("SELECT TKOSU, TDKEIN FROM SITZ WHERE KAISYA = 1 AND SEQ = :SEQ", "SEQ", intSEQ))
                Assert.Equal("1:1:2:20261201", DbRows("SELECT GYO, LABELNO, KOSU, HDATE FROM TAGTR WHERE KAISYA = 1 AND DENPNO = 36 AND SEQ = :SEQ", "SEQ", intSEQ))

                ' Reading again shows the stored changes: the first line at quantity 5 and the
                ' added JAN on GYO 3.
                EnterDenp(frm, "990401")
                Assert.Equal(3, frm.mrsMeisai.RowCount)
                Assert.Equal("5 4901234500044:3", gudtMeisai(1).decKOSU.ToString("0") & " " & gudtMeisai(2).lngJAN & ":" & gudtMeisai(2).intGYO)
                '行番号に空きがある伝票に足した JAN 無しの行: 新しいコード (伝票番号 + 行番号 + 部門) は最後の行番号の次
                For Each strCell As String() In {New String() {"MAKER", "13"}, New String() {"HINBAN", "NEW-2"}, New String() {"BUMON", "20"},
                                                 New String() {"JAN_NM", "テスト品"}, New String() {"KOSU", "1"}, New String() {"DKIN", "300"}}
                    ' Row 2 is filled without a JAN; the assertion message names the cell whose
                    ' entry failed.
                    Assert.True(EnterCell(frm, 2, strCell(0), strCell(1)), strCell(0))
                Next
                PressF(frm, 12)
                Assert.StartsWith("4:209904014020", DbRows("SELECT GYO, JAN FROM SITZM WHERE KAISYA = 1 AND SEQ = :SEQ AND GYO = 4", "SEQ", intSEQ))
            End Sub)
        End Using
    End Sub

    'F8 + F11 で発注から登録した伝票を選び F12 で削除: 伝票・行・タグが消え、発注は元に戻り、番号はまた使える
    <Fact>
    Public Sub F8_DeleteSlipFromOrder()
        Using New GuardSlips
            ' Snapshot of order 1's lines, compared as text after the delete.
            Dim strHACYM As String = "SELECT GYO, SIKOSU, SIENDDATE FROM HACYM WHERE KAISYA = 1 AND SEQ = 1 ORDER BY GYO"
            Dim strBefore As String = DbRows(strHACYM)
            RunScreen(Sub(frm)
                EnterOrder(frm, "500")
                EnterDenp(frm, "990402")
                PressF(frm, 12)
                ' Registering from the order must change its lines first, otherwise the restore
                ' check at the end would prove nothing.
                Assert.NotEqual(strBefore, DbRows(strHACYM))
                Dim intSEQ As Integer = CInt(DbInt("SELECT SEQ FROM SITZ WHERE KAISYA = 1 AND DENP = 990402"))

                PressF(frm, 8)
                Assert.Equal(処理Mode.削除, genmMode)
                ' Queued for the search that F11 opens: picks the row whose DENP is 990402.
                DriveDialogs(Function(f) PickRow(f, "DENP", 990402))
                PressF(frm, 11)
                Assert.Equal("990402", frm.txtDenp.Text)
                ' Delete mode shows the slip's four rows read-only.
                Assert.Equal(4, frm.mrsMeisai.RowCount)
                Assert.True(frm.mrsMeisai.ReadOnly)
                PressF(frm, 12)
                Assert.Equal("伝票番号 :   990402 を削除しました。", frm.CntFP.mcntFPstrMsg)
                ' Slip header, lines and tags for that SEQ must all be gone.
                Assert.Equal("0 0 0", String.Join(" ", {"SITZ", "SITZM", "TAGTR"}.Select(
                    Function(t) DbInt("SELECT COUNT(*) FROM " & t & " WHERE KAISYA = 1 AND SEQ = :SEQ", "SEQ", intSEQ))))
                Assert.Equal(strBefore, DbRows(strHACYM))

                PressF(frm, 6)
                ' After F7 mode was left with F6, the freed number starts a new slip with one row,
                ' where a number still in use gives 0 rows.
                StartSlip(frm, "1", "990402")
                Assert.Equal(1, frm.mrsMeisai.RowCount)
            End Sub)
        End Using
    End Sub

End Class
