
''' <summary>F9 で仕入伝票を印刷、Shift+F3 で印刷待ちを外す。</summary>
Public Class PrintTests

    ''' <summary>
    ''' Counts company 1, store 1 slips still marked for printing (DENPR = 1).
    ''' </summary>
    Private Const C_PENDING As String = "SELECT COUNT(*) FROM SITZ WHERE KAISYA = 1 AND TENPO = 1 AND DENPR = 1"

    'cups-pdf の出力 ($HOME/PDF) に新しい PDF ができるまで待つ
    Private Shared Function PdfCount() As Integer
        Dim strDir As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        ' A missing output folder counts as 0 files.
        Return If(Directory.Exists(strDir), Directory.GetFiles(strDir, "*.pdf").Length, 0)
    End Function

    Private Shared Function WaitPdf(intBefore As Integer) As Boolean
        ' Polls up to 60 times, 500 ms apart (30 seconds), for the file count to go past
        ' intBefore.
        For i As Integer = 1 To 60
            If PdfCount() > intBefore Then Return True
            Threading.Thread.Sleep(500)
        Next
        Return False
    End Function

    '新規の F9 は印刷待ちの 2 枚を印刷して印刷済にし、2 回目は対象なし。変更モードは画面の伝票を印刷 (新しい印刷待ちは残る)。
    'Shift+F3 は確認のあと印刷待ちを外す
    <Fact>
    Public Sub F9_PrintsPendingSlips_ShiftF3ClearsFlags()
        Using New GuardSlips
            RunScreen(Sub(frm)
                RegisterSlip(frm, "990501", True, "4901234500013", "1")
                RegisterSlip(frm, "990502", True, "4901234500051", "2")
                RegisterSlip(frm, "990503", False, "4901234500044", "1")
                ' Only the two slips registered with printing on are waiting.
                Assert.Equal(2, DbInt(C_PENDING))
                Dim intPdf As Integer = PdfCount()
                Seen.Clear()
                PressF(frm, 9)
                Assert.Empty(Seen)
                ' Printing in new mode clears the print mark on every waiting slip.
                Assert.Equal(0, DbInt(C_PENDING))
                Assert.True(WaitPdf(intPdf), "PDF が出ない")
                PressF(frm, 9)
                Assert.Contains(Seen, Function(s) s.Contains("印刷対象の伝票がありません"))

                ' Adds a new waiting slip before printing slip 990501 in change mode.
                RegisterSlip(frm, "990504", True, "4901234500044", "1")
                PressF(frm, 7)
                EnterDenp(frm, "990501")
                intPdf = PdfCount()
                Seen.Clear()
                PressF(frm, 9)
                Assert.Empty(Seen)
                Assert.True(WaitPdf(intPdf), "PDF が出ない (変更)")
                ' Printing the slip shown does not clear the print mark on 990504.
                Assert.Equal(1, DbInt(C_PENDING))

                'Shift+F3: いいえ はそのまま、はい で店舗の印刷待ちを外す
                Answers.Enqueue(DialogResult.No)
                ' Shift+F3 with the queued No keeps the print mark.
                PressF(frm, 15)
                Assert.Equal(1, DbInt(C_PENDING))
                PressF(frm, 15)
                Assert.Equal(0, DbInt(C_PENDING))
                Assert.Equal(" 伝票印刷対象データを対象外に変更しました", frm.CntFP.mcntFPstrMsg)
            End Sub)
        End Using
    End Sub

End Class
