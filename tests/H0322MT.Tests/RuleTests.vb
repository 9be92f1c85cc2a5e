''' <summary>規則: 端数処理、税込・税抜、税率、JAN チェック、Shift-JIS のバイト数、入力ボックスの検査。</summary>
Public Class RuleTests

    '端数処理 0:四捨五入 1:切上げ 2:切捨て (負の値は絶対値で処理: 返品が仕入と対称になる)
    <Theory>
    <InlineData("2.5", 0, 0, "3")>
    <InlineData("2.1", 0, 1, "3")>
    <InlineData("2.9", 0, 2, "2")>
    Public Sub Round_Modes(strValue As String, intDigits As Integer, intMode As Integer, strExpected As String)
        ' With 0 digits: 2.5 rounds to 3, 2.1 rounds up to 3, and 2.9 truncates to 2.
        Assert.Equal(CDec(strExpected), fncRound(CDec(strValue), intDigits, intMode))
    End Sub

    '税込 = 価格 × (100 + 率) / 100、税抜 = 価格 × 100 / (100 + 率)、どちらも端数処理を通す
    <Theory>
    <InlineData(True, 1000, "10", 0, "1100")>
    <InlineData(False, 1100, "10", 0, "1000")>
    Public Sub Tax_WithAndWithout(blnWith As Boolean, intPrice As Integer, strRate As String, intMode As Integer, strExpected As String)
        Dim obj As New cls共通処理.mcls共通TAX
        ' 1000 × 110 / 100 = 1100, and 1100 × 100 / 110 = 1000.
        Dim decRet As Decimal = If(blnWith, obj.GetPriceWithTax(intPrice, CDec(strRate), 0, intMode),
                                            obj.GetPriceWithoutTax(intPrice, CDec(strRate), 0, intMode))
        Assert.Equal(CDec(strExpected), decRet)
    End Sub

    'EAN: 8 桁または 13 桁、チェックデジットが正しいこと
    <Theory>
    <InlineData("4901234500013", 0)>
    <InlineData("490123450001", -1)>
    Public Sub Jan_CheckDigit(strJAN As String, intExpected As Integer)
        ' 13 digits with a valid check digit give 0; 12 digits give -1.
        Assert.Equal(intExpected, fncCheckJAN_Tool(strJAN, True))
    End Sub

    'Shift-JIS: 全角 2 バイト、半角 (半角カナも) 1 バイト。全角文字の途中では切らない
    <Fact>
    Public Sub ShiftJis_TrimAndFullWidth()
        ' Each full-width character is 2 bytes, so サン uses 4 of the 5, and adding プ would need 6.
        Assert.Equal("サン", fncTrimByteSize("サンプルアパレル", 5))
        ' 1 + 3 × 2 = 7 bytes, well within 20, so the text is unchanged.
        Assert.Equal("Tシャツ", fncTrimByteSize("Tシャツ", 20))
        ' Half-width letters and half-width kana make this False; the full-width hyphen below
        ' makes it True.
        Assert.False(fncCheck_2ByteStr("TS-100 ｱｲ"))
        Assert.True(fncCheck_2ByteStr("TS－100"))
    End Sub

    '税率は税マスターの税コードと日付 (その日に有効な率)。無い税コード・有効前の日付は -1
    <Fact>
    Public Sub TaxRate_ByTaxNumberAndDate()
        RunScreen(Sub(frm)
            Dim udt As New clsSYOHN.mclsSYOHN.Data
            udt.EffectiveTaxNo1 = 1
            udt.EffectiveTaxNoD = 2
            ' Tax number 1 gives 8 up to 20190930 and 10 from 20191001.
            Assert.Equal(8D, GetTaxRate(TaxNo.No1, udt, 20190930))
            Assert.Equal(10D, GetTaxRate(TaxNo.No1, udt, 20191001))
            Assert.Equal(8D, GetTaxRate(TaxNo.D, udt, 20261215))
            ' A date before any rate of tax number 1 takes effect gives -1.
            Assert.Equal(-1D, GetTaxRate(TaxNo.No1, udt, 20140331))
        End Sub)
    End Sub

    '伝票番号 0 と日付 2026/13/40 は Enter で断られ、正しい日付は書式化される
    <Fact>
    Public Sub TextBoxes_RefuseBadValues()
        RunScreen(Sub(frm)
            frm.txtDenp.Text = "0"
            PressKey(frm.txtDenp, Keys.Enter)
            Assert.Contains(Seen, Function(s) s.Contains("伝票番号は １ ～ ９９９９９９９９ です"))
            Assert.True(frm.txtDenp.WelvolorErrValue)
            ' The refused number loads no slip.
            Assert.Equal(0, frm.mrsMeisai.RowCount)

            frm.txtSDate.Text = "2026/13/40"
            PressKey(frm.txtSDate, Keys.Enter)
            Assert.Contains(Seen, Function(s) s.Contains("入力の日付が正しくありません"))
            Assert.True(frm.txtSDate.WelvolorErrValue)

            frm.txtSDate.Text = "20261214"
            PressKey(frm.txtSDate, Keys.Enter)
            Assert.False(frm.txtSDate.WelvolorErrValue)
            ' An accepted date is rewritten with slashes.
            Assert.Equal("2026/12/14", frm.txtSDate.Text)
        End Sub)
    End Sub

End Class
