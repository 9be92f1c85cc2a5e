
''' <summary>担当者変更、画面設定、中止・新規・終了、全取消・全解除。</summary>
Public Class KeyTests

    'Shift+F1: 担当者を検索で選びパスワード (違えば断って検索し直し) で交代。F1 で終わると次の起動はその担当者
    <Fact>
    Public Sub ShiftF1_ChangesStaffKeptAfterRestart()
        ' Restores the common and screen settings files afterwards, so the staff change saved here
        ' does not carry over into other tests.
        Using New KeepSettings
            RunScreen(Sub(frm)
                ' Steps run in order: the first pick with the wrong password "1111" is refused,
                ' then the staff member is picked again with "1234".
                DriveDialogs(Function(f) PickRow(f, "NM", "山田 太郎"), Function(f) TypePassword(f, "1111"),
                             Function(f) PickRow(f, "NM", "山田 太郎"), Function(f) TypePassword(f, "1234"))
                ' These tests press 12 + n for Shift+Fn: 13 here is Shift+F1, 15 is Shift+F3 and
                ' 17 is Shift+F5.
                PressF(frm, 13)
                Assert.Contains(Seen, Function(s) s.Contains("パスワードが違います。担当者入力できません"))
                ' During the session field 8 holds the code zero-padded ("00002") and the level is
                ' 5. After the restart the same field reads "2".
                Assert.Equal("00002:山田 太郎:5", frm.CntHP.mcntHP_NAME(8) & ":" & frm.CntHP.mcntHP_NAME(9) & ":" & gintIni担当Level)
                PressF(frm, 1)
                Assert.True(frm.IsDisposed)
            End Sub)
            ' Cleared between the two runs so the second run reads the settings that the first run
            ' saved.
            gobjCommDB = Nothing
            RunScreen(Sub(frm) Assert.Equal("2:山田 太郎:2", frm.CntHP.mcntHP_NAME(8) & ":" & frm.CntHP.mcntHP_NAME(9) & ":" & frm.txtTanto.Text))
        End Using
    End Sub

    'Shift+F5: 設定画面で変えたガイドが XML に保存され、画面に出る
    <Fact>
    Public Sub ShiftF5_SettingsSavedAndShown()
        Using New KeepSettings
            RunScreen(Sub(frm)
                DriveDialogs(Function(f)
                                 Dim dgv As DataGridView = FindAll(Of DataGridView)(f).First()
                                 ' Edits the bound row whose NO is the slip number item, which
                                 ' changes the guide text that the settings dialog saves on 更新.
                                 dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.DataBoundItem, DataRowView)).
                                     First(Function(v) CInt(v("NO")) = KeyCtrl.伝票番号)("strMemo1") = "テスト用ガイド"
                                 ClickButton(f, "更新")
                                 Return True
                             End Function)
                '画面は F17 を使えるようにしない (sub画面初期化・sub処理区分Fkey設定) ので、このキーだけ処理を直接呼ぶ
                CallPrivate(frm, "CntFP_cntFkey_Down", 17)
                ' Checks both the in-memory item table and the saved screen XML.
                Assert.Equal("テスト用ガイド", gudt項目(KeyCtrl.伝票番号).strMemo1)
                Assert.Contains("テスト用ガイド", File.ReadAllText(Path.Combine(Application.StartupPath, "INI", "H0322MT_仕入入力.xml")))
                ' Entering the slip number box shows that item's guide text in the function-key
                ' message area.
                CallPrivate(frm.txtDenp, "OnGotFocus", EventArgs.Empty)
                Assert.Equal("テスト用ガイド", frm.CntFP.mcntFPstrMsg)
            End Sub)
        End Using
    End Sub

    'F3 は伝票を空にしてキーを開ける。F6 は (伝票を読む前の) 変更モードから新規モードに戻る
    <Fact>
    Public Sub F3ClearsSlip_F6BackToNewMode()
        RunScreen(Sub(frm)
            StartSlip(frm, "1", "990601")
            EnterLine(frm, 0, "4901234500013", "2")
            PressF(frm, 3)
            ' Clearing leaves no rows and a zero total, and the supplier and store boxes open
            ' again.
            Assert.Equal("0:0", frm.mrsMeisai.RowCount & ":" & frm.lblTDkei.Text)
            Assert.True(frm.txtSiire.Enabled And frm.txtTenpo.Enabled)
            PressF(frm, 7)
            Assert.Equal(処理Mode.変更, genmMode)
            frm.txtDenp.Text = "990601"
            PressF(frm, 6)
            Assert.Equal(処理Mode.新規, genmMode)
            ' Going back to new mode also empties the slip number that was typed in change mode.
            Assert.Equal("新規:", frm.lbl処理区分.Text & ":" & frm.txtDenp.Text)
        End Sub)
    End Sub

    '全取消で合計が 0、全解除で戻る
    <Fact>
    Public Sub AllLinesButtons_TotalsFollow()
        RunScreen(Sub(frm)
            StartSlip(frm, "1", "990602")
            EnterLine(frm, 0, "4901234500013", "2")
            EnterLine(frm, 1, "4901234500051", "1")
            frm.btn全取消.PerformClick()
            ' gudtMeisai(i) holds grid row i - 1, so index 2 is the second line; its delete flag
            ' is 1 after 全取消.
            Assert.Equal("0 0 1", frm.lblTDkei.Text & " " & frm.txtTAX.Text & " " & gudtMeisai(2).intchkDelete)
            frm.btn全解除.PerformClick()
            ' 2 × 1000 at 10% plus 1 × 600 at 8% gives 2,600, and the tax is 200 + 48 = 248.
            Assert.Equal("2,600 248", frm.lblTDkei.Text & " " & frm.txtTAX.Text)
        End Sub)
    End Sub

End Class
