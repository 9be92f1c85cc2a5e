''' <summary>新規モードの F12 で仕入伝票を登録する。</summary>
Public Class RegisterTests

    '商品 2 行・JAN 無しの行 (新しいコード)・取消行・セット商品 (数量 2) を F12 (確認あり) で登録:
    '伝票・行 (取消行は無く 1 から番号)・構成品 (親はセット行の番号)・タグ・新商品・商品の仕入日
    <Fact>
    Public Sub F12_WritesSlipLinesSetComponentsTagsAndNewProduct()
        Using New GuardSlips
            RunScreen(Sub(frm)
                StartSlip(frm, "1", "990201")
                EnterLine(frm, 0, "4901234500013", "2")
                EnterLine(frm, 1, "4901234500051", "1")
                For Each strCell As String() In {New String() {"MAKER", "13"}, New String() {"HINBAN", "NEW-1"}, New String() {"BUMON", "20"},
                                                 New String() {"JAN_NM", "テスト品"}, New String() {"KOSU", "5"}, New String() {"DKIN", "300"},
                                                 New String() {"UKIN", "600"}, New String() {"TAG", "1"}}
                    Assert.True(EnterCell(frm, 2, strCell(0), strCell(1)), strCell(0))
                Next
                EnterLine(frm, 3, "4901234500020", "1")
                ToggleDelete(frm, 3)
                EnterLine(frm, 4, "4901234500075", "2")
                '運送費を空にしたまま (ボックスを離れずに) F12
                frm.txtUnsou.Text = ""

                PressF(frm, 12)
                ' The confirmation question was raised before writing.
                Assert.Contains(Seen, Function(s) s.Contains("新規登録処理"))
                Assert.Equal("伝票番号 :   990201 を新規登録しました。", frm.CntFP.mcntFPstrMsg)
                Assert.Equal(0, frm.mrsMeisai.RowCount)
                Assert.Equal("", frm.txtDenp.Text)
            End Sub)

            ' TKOSU 10 = 2 + 1 + 5 + 2, leaving out the cancelled line. TDKEIN 9700 = 2 × 1000 +
            ' 600 + 5 × 300, leaving 5,600 for the two sets. The blank freight box gives SORYO 0.
            Assert.Equal("1:1:1:10:9700:0:1:1:H0322MT",
                         DbRows("SELECT TENPO, KUBN, SIIRE, TKOSU, TDKEIN, SORYO, DENPR, TANTO, PGMID FROM SITZ WHERE KAISYA = 1 AND DENP = 990201"))
            Dim intSEQ As Integer = CInt(DbInt("SELECT SEQ FROM SITZ WHERE KAISYA = 1 AND DENP = 990201"))
            ' The code that was generated for the line entered without a JAN.
            Dim lngNew As Long = DbInt("SELECT JAN FROM SITZM WHERE KAISYA = 1 AND SEQ = :SEQ AND BGYO = 0 AND GYO = 3", "SEQ", intSEQ)
            ' The cancelled line is not written and the rest are numbered from 1, so the set line
            ' becomes 4.
            Assert.Equal("1:4901234500013:2 2:4901234500051:1 3:" & lngNew & ":5 4:4901234500075:2",
                         DbRows("SELECT GYO, JAN, KOSU FROM SITZM WHERE KAISYA = 1 AND SEQ = :SEQ AND BGYO = 0 ORDER BY GYO", "SEQ", intSEQ))
            ' The generated code starts with 20 and passes the check digit test.
            Assert.StartsWith("20", lngNew.ToString)
            Assert.Equal(0, fncCheckJAN_Tool(lngNew.ToString, True))
            Assert.NotEqual(2000000000015L, lngNew)
            Assert.Equal("4:4901234500037:2 4:4901234500044:4",
                         DbRows("SELECT BGYO, JAN, KOSU FROM SITZM WHERE KAISYA = 1 AND SEQ = :SEQ AND BGYO > 0 ORDER BY GYO", "SEQ", intSEQ))
            ' One tag row per written line, with label 1 and the line's quantity.
            Assert.Equal("1:1:2 2:1:1 3:1:5 4:1:2",
                         DbRows("SELECT GYO, LABELNO, KOSU FROM TAGTR WHERE KAISYA = 1 AND DENPNO = 36 AND SEQ = :SEQ ORDER BY GYO", "SEQ", intSEQ))
            Dim strToday As String = Today.ToString("yyyyMMdd")
            ' The new product carries the line's name, maker, item number, department, supplier 1,
            ' cost 300 and today's date.
            Assert.Equal("テスト品:13:NEW-1:20:1:300:" & strToday,
                         DbRows("SELECT NM, MAKER, HINBAN, BUMON, SIIRE, DKIN, ESDATE FROM SYOHN WHERE KAISYA = 1 AND CD = :CD", "CD", lngNew))
            ' Registering also sets today's date on the existing product that was received.
            Assert.Equal(strToday, DbRows("SELECT ESDATE FROM SYOHN WHERE KAISYA = 1 AND CD = 4901234500013"))
        End Using
    End Sub

End Class
