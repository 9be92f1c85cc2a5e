''' <summary>明細の行: 商品・金額・税・合計、検索。</summary>
Public Class LineTests

    'JAN で行が埋まり固まり数量へ。数量で金額・合計・税率ごとの税 (仕入先 1 は切捨て)・次の行。取消は合計から外れる
    <Fact>
    Public Sub ProductLines_AmountsTotalsAndTaxPerRate()
        RunScreen(Sub(frm)
            StartSlip(frm, "1", "990101")
            Assert.True(EnterCell(frm, 0, "JAN", "4901234500013"))
            ' An accepted JAN moves the cursor on to the quantity.
            Assert.Equal("KOSU", frm.mrsMeisai.CurrentCell.Name)
            Assert.Equal("Tシャツ ホワイト M", frm.mrsMeisai(0, "JAN_NM").Value)
            ' The product name is filled from the product data and locked against editing.
            Assert.False(frm.mrsMeisai(0, "JAN_NM").Enabled)
            Assert.True(EnterCell(frm, 0, "KOSU", "3"))
            ' A quantity on the last row adds a new empty row.
            Assert.Equal(2, frm.mrsMeisai.RowCount)
            ' The line amount is 3 × 1000.
            Assert.Equal("3000:50", CDec(frm.mrsMeisai(0, "DKEI").Value).ToString("0") & ":" & CDec(frm.mrsMeisai(0, "KAKERITU").Value).ToString("0"))

            '8% の商品を原価 612 に: 税込 660.96 → 661 (四捨五入)、税 48.96 → 48 (切捨て)
            Assert.True(EnterCell(frm, 1, "JAN", "4901234500051"))
            Assert.True(EnterCell(frm, 1, "KOSU", "1"))
            Assert.True(EnterCell(frm, 1, "DKIN", "612"))
            ' gudtMeisai(2) is grid row 1, so this is the 8% line.
            Assert.Equal(661D, gudtMeisai(2).decDKINS)
            Assert.Equal(3, frm.mrsMeisai.RowCount)
            ' Quantity 3 + 1 = 4. Cost 3000 + 612 = 3,612. Tax at 10% on 3000 is 300, and at 8% on
            ' 612 it is 48.96, truncated to 48. Total tax 348, and 3,612 + 348 = 3,960.
            Assert.Equal("4 3,612 300 48 348 3,960", String.Join(" ", frm.lblTkosu.Text, frm.lblTDkei.Text, frm.lbl消費税１.Text,
                                                               frm.lbl消費税２.Text, frm.txtTAX.Text, frm.txtGoukei.Text))
            Assert.StartsWith("10", frm.lbl税率１.Text)
            Assert.StartsWith("8", frm.lbl税率２.Text)

            ToggleDelete(frm, 1)
            ' With the 8% line cancelled, only the 10% line's 3,000 and its 300 tax remain.
            Assert.Equal("3,000 300", frm.lblTDkei.Text & " " & frm.txtTAX.Text)
            ToggleDelete(frm, 1)
            Assert.Equal("3,612", frm.lblTDkei.Text)
        End Sub)
    End Sub

    '断られて留まる: 未登録・削除済の商品、チェックデジット違い、他の仕入先 (いいえ)、未登録のメーカー・季節・ラベル
    <Fact>
    Public Sub RefusedCodes_KeepTheCursor()
        RunScreen(Sub(frm)
            StartSlip(frm, "1", "990102")
            For Each strJAN As String In {"4901234599994", "4901234500099", "4901234500014"}
                ' Seen is cleared per code so that NotEmpty proves this code raised its own
                ' message.
                Seen.Clear()
                Assert.False(EnterCell(frm, 0, "JAN", strJAN), strJAN)
                Assert.Equal("JAN", frm.mrsMeisai.CurrentCell.Name)
                Assert.NotEmpty(Seen)
                ' Escape drops the refused text before the next code is typed into the same cell.
                GridKey(frm, Keys.Escape)
            Next
            Assert.Contains(Seen, Function(s) s.Contains("チェックデジット"))
            ' The queued No answers the question about a different supplier, so the code is
            ' refused.
            Answers.Enqueue(DialogResult.No)
            Assert.False(EnterCell(frm, 0, "JAN", "4901234500068"))
            Assert.Contains(Seen, Function(s) s.Contains("仕入先が伝票の仕入先と一致しません"))
            GridKey(frm, Keys.Escape)
            ' Entering the same code again without a queued No is accepted, and the line takes
            ' that product.
            Assert.True(EnterCell(frm, 0, "JAN", "4901234500068"))
            Assert.Equal("フェイスタオル", gudtMeisai(1).strNAME)
            Assert.True(EnterCell(frm, 0, "KOSU", "1"))

            ' Each entry is the cell, a code not in the master, and the word in the refusal
            ' message. All three are tried on row 1.
            For Each strCell As String() In {New String() {"MAKER", "199", "メーカー"}, New String() {"KISETU", "7", "季節"}, New String() {"TAG", "5", "ラベル"}}
                Assert.False(EnterCell(frm, 1, strCell(0), strCell(1)), strCell(0))
                Assert.Contains(Seen, Function(s) s.Contains("この" & strCell(2) & "コードは登録にありません"))
                GridKey(frm, Keys.Escape)
            Next
            Assert.True(EnterCell(frm, 1, "TAG", "2"))
        End Sub)
    End Sub

    'メーカー + 品番で商品を見つける。部門だけの行は部門の税 (食品 8%)、未登録の部門は断る
    <Fact>
    Public Sub ItemNumberAndDepartmentLines()
        RunScreen(Sub(frm)
            StartSlip(frm, "1", "990103")
            Assert.True(EnterCell(frm, 0, "MAKER", "11"))
            '文字のセルではプラスキーは何もしない
            Dim ctl As Control = EditCell(frm, 0, "HINBAN", "PS-200")
            PressKey(ctl, Keys.Add)
            GridKey(frm, Keys.Enter)
            ' The closed editor shows that Enter was accepted after the plus key.
            Assert.False(ctl.Visible)
            With gudtMeisai(1)
                ' Maker 11 with item number PS-200 finds the product in department 10, with cost
                ' 1800 at 10%.
                Assert.Equal("ポロシャツ ブルー L:10:1800:10", .strNAME & ":" & .intBUMON & ":" & .decDKIN.ToString("0") & ":" & .decTAXRATE_D.ToString("0"))
            End With
            Assert.True(EnterCell(frm, 0, "KOSU", "1"))
            Assert.True(EnterCell(frm, 1, "BUMON", "30"))
            Assert.True(EnterCell(frm, 1, "DKIN", "500"))
            With gudtMeisai(2)
                ' A department-only line takes its name and tax from the department: tax number 2
                ' at 8%, so 500 becomes 540 with tax.
                Assert.Equal("食品:2:8:540", .strNAME & ":" & .intTAXNO_D & ":" & .decTAXRATE_D.ToString("0") & ":" & .decDKINS.ToString("0"))
            End With
            ' Changing a line that is already filled to an unregistered department is refused.
            Assert.False(EnterCell(frm, 1, "BUMON", "99"))
            Assert.Contains(Seen, Function(s) s.Contains("部門未登録"))
        End Sub)
    End Sub

    '内税の仕入先: 原価は税込で入り税抜を求める。伝票の税は出ない
    <Fact>
    Public Sub TaxInclusiveSupplier_CostWithTax()
        RunScreen(Sub(frm)
            StartSlip(frm, "3", "990104")
            Assert.True(EnterCell(frm, 0, "JAN", "4901234500082"))
            Assert.True(EnterCell(frm, 0, "KOSU", "2"))
            Assert.True(EnterCell(frm, 0, "DKIN", "550"))
            With gudtMeisai(1)
                ' For a tax-inclusive supplier the entered 550 is kept as the tax-included cost,
                ' and the cost without tax is 550 × 100 / 110 = 500.
                Assert.Equal("1:550:500", .intTAXKUBN & ":" & .decDKINS.ToString("0") & ":" & .decDKIN.ToString("0"))
            End With
            ' The total is 2 × 550, and no separate slip tax is added.
            Assert.Equal("1,100 0", frm.lblTDkei.Text & " " & frm.txtTAX.Text)
        End Sub)
    End Sub

    'Home の検索: 商品検索 (商品を読むのと同じ店舗: 店舗固定なので店舗 0 の商品だけ)、品番の JAN 一覧 (2 品)、
    'ラベル一覧、コメント画面。選んだものが行に入る
    <Fact>
    Public Sub HomeLookups_PickLandsInCell()
        ' Restores SYOHN afterwards, because a store 1 product is inserted here.
        Using New GuardSlips
            DbExec("INSERT INTO SYOHN (KAISYA, TENPO, CD, NM) VALUES (1, 1, 4901234500105, '店舗 1 の商品')")
            ' Starts as True so the final check also fails if the product-search step never ran.
            Dim blnStore1 As Boolean = True
            RunScreen(Sub(frm)
                StartSlip(frm, "1", "990105")
                DriveDialogs(Function(f)
                                 ' Records whether the store 1 product appears in the search list
                                 ' before the row is picked.
                                 blnStore1 = CType(FindAll(Of DataGridView)(f).First().DataSource, DataTable).Select("CD = 4901234500105").Length > 0
                                 Return PickRow(f, "CD", 4901234500037L)
                             End Function,
                             Function(f) PickRow(f, "JAN", 4901234500020L),
                             Function(f)
                                 Dim lst As ListBox = FindAll(Of ListBox)(f).First()
                                 ' Picks the list item whose trimmed text starts with "02". If
                                 ' none does, FindIndex gives -1 and nothing is selected.
                                 lst.SelectedIndex = lst.Items.Cast(Of Object).ToList().FindIndex(Function(o) o.ToString.Trim.StartsWith("02"))
                                 ClickButton(f, "選択")
                                 Return True
                             End Function,
                             Function(f)
                                 CType(f, frmCM).txtCM1.Text = "2"
                                 ClickButton(f, "確定")
                                 Return True
                             End Function)
                ' The Home presses below open the product search, the JAN list, the label list and
                ' then the comment screen, in the same order as the steps above.
                HomeInCell(frm, 0, "JAN", "")
                Assert.Equal(4901234500037L, gudtMeisai(1).lngJAN)
                Assert.Equal("ポロシャツ ブルー L", frm.mrsMeisai(0, "JAN_NM").Value)
                Assert.True(EnterCell(frm, 0, "KOSU", "1"))
                Assert.True(EnterCell(frm, 1, "MAKER", "11"))
                HomeInCell(frm, 1, "HINBAN", "TS-100")
                Assert.Equal(4901234500020L, gudtMeisai(2).lngJAN)
                HomeInCell(frm, 1, "TAG", "")
                Assert.Equal(2, gudtMeisai(2).intLABELNO)
                frm.mrsMeisai.CurrentCellPosition = New GrapeCity.Win.MultiRow.CellPosition(1, "CM")
                ' A space on the CM cell opens the comment screen, which fills CM1 = 2.
                CallPrivate(frm.mrsMeisai, "OnKeyPress", New KeyPressEventArgs(" "c))
                Assert.Equal("2:CM1:新商品", gudtMeisai(2).intCM1 & ":" & frm.mrsMeisai(1, "CM").ToolTipText)
                ' No step gave up or threw.
                Assert.DoesNotContain(Seen, Function(s) s.StartsWith("dialog:"))
            End Sub)
            ' Checked after the screen has closed, from the value recorded inside the dialog step.
            Assert.False(blnStore1)
        End Using
    End Sub

End Class
