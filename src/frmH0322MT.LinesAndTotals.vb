' Keeps the detail rows in gudtMeisai and the MultiRow grid mrsMeisai in step, and derives the
' slip totals from them. Array slot n+1 backs grid row n, so each method that takes a grid row
' adds one before it indexes the array. subDisp_MrsGrid loads every row after a read, filling tag
' data through SetTagInfo and tax numbers from the product or department record. subCell_DKIN,
' subCell_UKIN and subCell_UKINS take one price edit and fill the partner price through gobj共通TAX,
' and subDisp_MeisaiArray redraws a single row and recomputes its line totals. subTotal_Mrs sums
' the undeleted rows into gudtGoukei and the labels, then calls subTotal_ALL, which adds freight
' and tax into the grand total.
Imports GrapeCity.Win.MultiRow
Imports cntFkeyPanel86.cntFkeyPanel
Imports cntHaedPanel86.cntHaedPanel
Imports H0322MT.modH0322MT
Imports H0322MT.modH0322MT_ACCESS
Imports H0322MT.modH0322MF_Get
Imports H0322MT.modH0322MF_Chk

Partial Public Class frmH0322MT
    Inherits System.Windows.Forms.Form
    '================================================================================
    ' PG-ID   : frmH0322MT
    ' Gamen   : 取引明細メンテナンス
    ' comment : Frm本体
    '================================================================================


    Private Sub subCell_DKIN(ByVal intMRow As Integer, ByVal decDKINN As Decimal)

        ' Stores a new unit price for grid row intMRow and derives its partner from decTAXRATE_D,
        ' with 0 digits and gint端数処理 as the rounding setting. The row's intTAXKUBN picks the
        ' direction. With 0 the input is decDKIN and decDKINS is priced with tax. With 1 the input
        ' is decDKINS and decDKIN is priced without tax. With 2 both take the input unchanged.
        Dim intDenpDate As Integer
        Dim strMSG As String

        intDenpDate = fncCheck_CInt(txtDDate.Text)

        Select Case gudtMeisai(intMRow + 1).intTAXKUBN
            Case 0
                ' In new mode an unchanged value returns at once and nothing is recomputed. In any
                ' other mode the pair is recomputed even when the value is the same.
                If gudtMeisai(intMRow + 1).decDKIN = decDKINN And genmMode = 処理Mode.新規 Then Exit Sub

                gudtMeisai(intMRow + 1).decDKIN = decDKINN
                gudtMeisai(intMRow + 1).decDKINS = gobj共通TAX.GetPriceWithTax(gudtMeisai(intMRow + 1).decDKIN, gudtMeisai(intMRow + 1).decTAXRATE_D, 0, gint端数処理)
            Case 1
                If gudtMeisai(intMRow + 1).decDKINS = decDKINN And genmMode = 処理Mode.新規 Then Exit Sub

                gudtMeisai(intMRow + 1).decDKINS = decDKINN
                gudtMeisai(intMRow + 1).decDKIN = gobj共通TAX.GetPriceWithoutTax(gudtMeisai(intMRow + 1).decDKINS, gudtMeisai(intMRow + 1).decTAXRATE_D, 0, gint端数処理)
            Case 2
                gudtMeisai(intMRow + 1).decDKINS = decDKINN
                gudtMeisai(intMRow + 1).decDKIN = decDKINN
            ' Any other intTAXKUBN leaves both prices as they were and only shows a warning that
            ' includes the value.
            Case Else
                strMSG = "税区分データが不正です。  TAXKUBN = " & gudtMeisai(intMRow + 1).intTAXKUBN.ToString
                MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Select


    End Sub
    ''' <summary>
    ''' Stores decUKIN, then computes a with-tax check value from decTAXRATE. Here the rate is not
    ''' decTAXRATE_D, and kubn 0 and 1 both price upward. An empty decUKINS (0) takes the check
    ''' value. Otherwise decUKINS is never overwritten, and a warning only shows the computed
    ''' amount.
    ''' </summary>
    Private Sub subCell_UKIN(ByVal intMRow As Integer, ByVal decUKINN As Decimal)
        Dim decCheckUKIN As Decimal
        Dim intDenpDate As Integer
        Dim strMSG As String

        intDenpDate = fncCheck_CInt(txtSDate.Text)

        gudtMeisai(intMRow + 1).decUKIN = decUKINN

        Select Case gudtMeisai(intMRow + 1).intTAXKUBN
            Case 0, 1
                decCheckUKIN = gobj共通TAX.GetPriceWithTax(gudtMeisai(intMRow + 1).decUKIN, gudtMeisai(intMRow + 1).decTAXRATE, 0, gint端数処理)
            Case 2
                decCheckUKIN = decUKINN
            ' decUKIN already holds the new value when this branch exits, so only the comparison
            ' is skipped.
            Case Else
                strMSG = "税区分データが不正です。  TAXKUBN = " & gudtMeisai(intMRow + 1).intTAXKUBN.ToString
                MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
        End Select

        If gudtMeisai(intMRow + 1).decUKINS = 0 Then
            gudtMeisai(intMRow + 1).decUKINS = decCheckUKIN
        ElseIf gintCheck差額 > 0 Then
            If Math.Abs(gudtMeisai(intMRow + 1).decUKINS - decCheckUKIN) >= gintCheck差額 Then

                strMSG = "計算上の税込金額は  " & decCheckUKIN.ToString("#,##0") & "  です。" & vbNewLine & _
                            "　　　　ご確認ください。"
                MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub
    ''' <summary>
    ''' This is the mirror of subCell_UKIN. It stores decUKINS and prices it without tax at
    ''' decTAXRATE. decUKIN is filled only while it is 0. Otherwise a difference of at least
    ''' gintCheck差額 shows the computed amount.
    ''' </summary>
    Private Sub subCell_UKINS(ByVal intMRow As Integer, ByVal decUKINN As Decimal)
        Dim decCheckUKIN As Decimal
        Dim intDenpDate As Integer
        Dim strMSG As String

        intDenpDate = fncCheck_CInt(txtSDate.Text)

        gudtMeisai(intMRow + 1).decUKINS = decUKINN

        Select Case gudtMeisai(intMRow + 1).intTAXKUBN
            Case 0, 1
                decCheckUKIN = gobj共通TAX.GetPriceWithoutTax(gudtMeisai(intMRow + 1).decUKINS, gudtMeisai(intMRow + 1).decTAXRATE, 0, gint端数処理)
            Case 2
                decCheckUKIN = decUKINN
            Case Else
                strMSG = "税区分データが不正です。  TAXKUBN = " & gudtMeisai(intMRow + 1).intTAXKUBN.ToString
                MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
        End Select

        If gudtMeisai(intMRow + 1).decUKIN = 0 Then
            gudtMeisai(intMRow + 1).decUKIN = decCheckUKIN
        ElseIf gintCheck差額 > 0 Then
            If Math.Abs(gudtMeisai(intMRow + 1).decUKIN - decCheckUKIN) >= gintCheck差額 Then

                strMSG = "計算上の税抜金額は  " & decCheckUKIN.ToString("#,##0") & "  です。" & vbNewLine & _
                            "　　　　ご確認ください。"
                MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Redraws grid row intMRow from its array entry. As side effects it writes looked-up color and
    ''' size names back into the entry, and it recomputes the N prices and all six line totals.
    ''' </summary>
    Private Sub subDisp_MeisaiArray(ByVal intMRow As Integer)
        Dim strNAME As String
        Dim decRITU As Decimal
        strNAME = ""

        With gudtMeisai(intMRow + 1)
            mrsMeisai(intMRow, "JAN").Value = .lngJAN
            mrsMeisai(intMRow, "MAKER").Value = .intMAKER
            mrsMeisai(intMRow, "HINBAN").Value = .strHINBAN
            mrsMeisai(intMRow, "BUMON").Value = .intBUMON
            mrsMeisai(intMRow, "JAN_NM").Value = .strNAME
            ' When the name type flag is False, the cell shows the code padded to four characters
            ' plus the table name, so code 12 shows as "  12 : " followed by the name. The name is
            ' also saved in strCOLONAME.
            If gblnColorNameType = True Then
                mrsMeisai(intMRow, "COLOR").Value = .strCOLONAME
            Else
                strNAME = fncGetNM_MyTable(gdtbColor, .intCOLONO)
                mrsMeisai(intMRow, "COLOR").Value = .intCOLONO.ToString.PadLeft(4) & " : " & strNAME
                .strCOLONAME = strNAME
            End If
            If gblnSizeNameType = True Then
                mrsMeisai(intMRow, "SIZE").Value = .strSIZENAME
            Else
                strNAME = fncGetNM_MyTable(gdtbSIZE, .intSIZENO)
                mrsMeisai(intMRow, "SIZE").Value = .intSIZENO.ToString.PadLeft(4) & " : " & strNAME
                .strSIZENAME = strNAME
            End If

            ' The N prices take the S values only for kubn 1. Kubn 0, kubn 2 and any other value
            ' take the plain prices.
            If .intTAXKUBN = 1 Then
                .decDKINN = .decDKINS
                .decUKINN = .decUKINS
            Else
                .decDKINN = .decDKIN
                .decUKINN = .decUKIN
            End If

            ' Each line total is unit price times decKOSU, passed to fncRound with 0 digits.
            ' Cost-side totals use gintRound原価 and selling-side totals use gintRound売価. For
            ' example, 123.5 × 3 hands 370.5 to fncRound.
            .decDKEI = fncRound(.decDKIN * .decKOSU, 0, gintRound原価)
            .decDKEIS = fncRound(.decDKINS * .decKOSU, 0, gintRound原価)
            .decUKEI = fncRound(.decUKIN * .decKOSU, 0, gintRound売価)
            .decUKEIS = fncRound(.decUKINS * .decKOSU, 0, gintRound売価)
            .decDKEIN = fncRound(.decDKINN * .decKOSU, 0, gintRound原価)
            .decUKEIN = fncRound(.decUKINN * .decKOSU, 0, gintRound売価)

            mrsMeisai(intMRow, "TEIKA").Value = .decTEIKA
            mrsMeisai(intMRow, "KOSU").Value = .decKOSU
            ' The cost columns show the N values, while UKIN, UKEI and UKINS show the plain and S
            ' values directly.
            mrsMeisai(intMRow, "DKIN").Value = .decDKINN
            mrsMeisai(intMRow, "DKEI").Value = .decDKEIN
            mrsMeisai(intMRow, "UKIN").Value = .decUKIN
            mrsMeisai(intMRow, "UKEI").Value = .decUKEI
            mrsMeisai(intMRow, "UKINS").Value = .decUKINS
            mrsMeisai(intMRow, "KISETU").Value = .intKISETU
            mrsMeisai(intMRow, "TAG").Value = .intLABELNO
            mrsMeisai(intMRow, "MAISU").Value = .decTAGKOSU
            ' KAKERITU is decDKINN × 100 / decUKINN, so 643 over 1000 gives 64.3. With gint掛率桁数 0
            ' the cell gets 64.3 as is. Otherwise gintRITU_ROUND 0 gives 64, 1 rounds half away
            ' from zero to 64, and any other value gives the ceiling, 65. A zero decUKINN leaves
            ' the cell as it was.
            If .decUKINN <> 0 Then
                decRITU = (.decDKINN * 100) / .decUKINN
                If gint掛率桁数 = 0 Then
                    mrsMeisai(intMRow, "KAKERITU").Value = decRITU
                Else
                    If gintRITU_ROUND = 0 Then
                        mrsMeisai(intMRow, "KAKERITU").Value = Math.Truncate(decRITU)
                    ElseIf gintRITU_ROUND = 1 Then
                        mrsMeisai(intMRow, "KAKERITU").Value = Math.Round(decRITU, MidpointRounding.AwayFromZero)
                    Else
                        mrsMeisai(intMRow, "KAKERITU").Value = Math.Ceiling(decRITU)
                    End If
                End If
            End If
        End With

        SetForeColor(intMRow)

    End Sub
    ''' <summary>
    ''' Keys gobjTag from the order slip (gobjHACY) or from gobjSITZ and calls FncTAG_Get, returning
    ''' its result. intIndex is an array index, not a grid row. The order-slip key reuses the slip
    ''' number as mintSEQ and takes its line number from intHGyo instead of intGYO.
    ''' </summary>
    Private Function SetTagInfo(ByVal intIndex As Integer, ByVal bln発注伝票 As Boolean) As Boolean
        gobjTag.mdecKOSU = 0
        gobjTag.mintHDATE = 0

        If bln発注伝票 = True Then
            With gobjTag
                .mintKAISYA = gobjHACY.mudtKey.intKAISYA
                .mintS_DATE = gobjHACY.mudtKey.intS_DATE
                .mintTENPO = gobjHACY.mudtKey.intTENPO
                .mintDENPNO = 33
                .mintKUBN = 1
                .mintSIIRE = gobjHACY.mudtKey.intSIIRE
                .mintDENP = gobjHACY.mudtKey.intDENP
                .mintSEQ = .mintDENP
                .mintGYO = gudtMeisai(intIndex).intHGyo
                .mintMGYO = 0
            End With
        Else
            With gobjTag
                .mintKAISYA = gobjSITZ.mudtKey.intKAISYA
                .mintS_DATE = gobjSITZ.mudtKey.intS_DATE
                .mintTENPO = gobjSITZ.mudtKey.intTENPO
                .mintDENPNO = 36
                .mintKUBN = 1
                .mintSIIRE = gobjSITZ.mudtKey.intSIIRE
                .mintDENP = gobjSITZ.mudtKey.intDENP
                .mintSEQ = gobjSITZ.mudtKey.intSEQ
                .mintGYO = gudtMeisai(intIndex).intGYO
                .mintMGYO = 0
            End With
        End If

        ' The flag is reset before the lookup whatever the result. On False the tag fields keep
        ' their earlier values.
        gudtMeisai(intIndex).intTAG_Flag = 0
        SetTagInfo = gobjTag.FncTAG_Get

        If SetTagInfo = True Then
            ' Only the first mudtTAGTR entry is copied. The tag list price overwrites decTEIKA as
            ' well as decTAGTEIKA.
            gudtMeisai(intIndex).intLABELNO = gobjTag.mudtTAGTR(0).mintLABELNO
            gudtMeisai(intIndex).decTAGKOSU = gobjTag.mudtTAGTR(0).mdecKOSU
            gudtMeisai(intIndex).intCM1 = gobjTag.mudtTAGTR(0).mintCM1
            gudtMeisai(intIndex).intCM2 = gobjTag.mudtTAGTR(0).mintCM2
            gudtMeisai(intIndex).decTAGTEIKA = gobjTag.mudtTAGTR(0).mdecTEIKA
            gudtMeisai(intIndex).decTEIKA = gobjTag.mudtTAGTR(0).mdecTEIKA

            ' A tag record with a positive mintHDATE zeroes the tag quantity.
            If gobjTag.mudtTAGTR(0).mintHDATE > 0 Then
                gudtMeisai(intIndex).decTAGKOSU = 0
            End If

            ' Concatenating with "" turns a Nothing memo into an empty string.
            gudtMeisai(intIndex).strMEMO1_TAG = "" & gobjTag.mudtTAGTR(0).mstrMEMO1
            gudtMeisai(intIndex).strMEMO2_TAG = "" & gobjTag.mudtTAGTR(0).mstrMEMO2

        End If

    End Function
    ''' <summary>
    ''' Loads array rows 1 to intReadMax into grid rows 0 to intReadMax-1 and resets each row's
    ''' display, tax rates and baselines. mintMaxGyo starts at 0 and is rebuilt in the loop.
    ''' </summary>
    Private Sub subDisp_MrsGrid(ByVal intReadMax As Integer, ByVal bln発注伝票 As Boolean)
        Dim intArr As Integer
        Dim intRow As Integer
        Dim decRITU As Decimal
        Dim strNAME As String
        Dim intDenpDate As Integer
        Dim strNM As String = ""

        intDenpDate = fncCheck_CInt(txtDDate.Text)

        mintMaxGyo = 0

        ' The grid gets one row more than the data. subTotal_Mrs stops at RowCount - 2, so that
        ' trailing row is never summed.
        mrsMeisai.RowCount = intReadMax + 1
        For intRow = 1 To intReadMax

            intArr = intRow - 1

            With gudtMeisai(intRow)
                .intLine = intRow   'D-MEISAI行番号
                mrsMeisai(intArr, "JAN").Value = .lngJAN
                mrsMeisai(intArr, "HINBAN").Value = .strHINBAN
                mrsMeisai(intArr, "MAKER").Value = .intMAKER
                mrsMeisai(intArr, "BUMON").Value = .intBUMON
                .strNAME = ""

                ' For rows with a JAN, tag data is read first and the product master second. A
                ' found, undeleted product therefore overwrites the tag's list price. If the
                ' product is missing or deleted, the name stays "". Either way the row is locked
                ' through EnableMRow.
                If .lngJAN > 0 Then
                    'TAGｶｳﾝﾄ用変数・要素のクリア

                    SetTagInfo(intRow, bln発注伝票)

                    '単価取得（商品マスター）
                    ReDim gobjSYOHN.mudtSYOHN(0)
                    gobjSYOHN.mudtSYOHN(0).mintKAISYA = gintIni会社
                    gobjSYOHN.mudtSYOHN(0).mintTENPO = fncCheck_CInt(txtTenpo.Text)
                    gobjSYOHN.mudtSYOHN(0).mlngCD = .lngJAN

                    If gobjSYOHN.fnc商品_get = True And gobjSYOHN.mudtSYOHN(0).mintDELDATE = 0 Then
                        .strNAME = gobjSYOHN.mudtSYOHN(0).mstrNM
                        .decTEIKA = gobjSYOHN.mudtSYOHN(0).mdecTEIKA
                        .decTAGTEIKA = gobjSYOHN.mudtSYOHN(0).mdecTEIKA
                    End If

                    .intJAN_Flag = 1
                    EnableMRow(intArr, False)
                Else
                    'JANコード＝0の時の税率を調べるために
                    '該当ページの部門コードを調べ、税率を取得しておく。

                    ReDim gobjBumon.mudtBUMON(0)
                    ' For rows without a JAN, the department's tax fields are copied into
                    ' gobjSYOHN.mudtSYOHN(0). The tax code below then reads one record shape for
                    ' both kinds of row.
                    gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                    gobjBumon.mudtBUMON(0).mintCD = .intBUMON

                    gobjBumon.fnc部門_get()

                    '部門別は「商品マスタ」と同じため、
                    '「Data_SYOHN」に変換して処理を行う

                    ReDim gobjSYOHN.mudtSYOHN(0)

                    With gobjSYOHN.mudtSYOHN(0)
                        '消費税率をセットします.
                        .mintURITAX = gobjBumon.mudtBUMON(0).mintURITAX
                        .mintSIRTAX = gobjBumon.mudtBUMON(0).mintSIRTAX

                        .mintBUMON = gobjBumon.mudtBUMON(0).mintCD
                        .mintITAK = gobjBumon.mudtBUMON(0).mintIKUBN

                        '有効税率ページNoもセットします
                        .EffectiveUriTax = .mintURITAX
                        .EffectiveSirTax = .mintSIRTAX

                        .EffectiveTaxNo1 = gobjBumon.mudtBUMON(0).EffectiveTaxNo1
                        .EffectiveTaxNo2 = gobjBumon.mudtBUMON(0).EffectiveTaxNo2
                        .EffectiveTaxNoD = gobjBumon.mudtBUMON(0).EffectiveTaxNoD

                    End With
                End If
                mrsMeisai(intArr, "JAN_NM").Value = .strNAME
                If gblnColorNameType = True Then
                    mrsMeisai(intArr, "COLOR").Value = .strCOLONAME
                Else
                    strNM = fncGetNM_MyTable(gdtbColor, .intCOLONO)
                    mrsMeisai(intArr, "COLOR").Value = .intCOLONO.ToString.PadLeft(4) & " : " & strNM
                End If
                ' A single-space size name is cleared before display.
                If .strSIZENAME = " " Then
                    .strSIZENAME = ""
                End If
                If gblnSizeNameType = True Then
                    mrsMeisai(intArr, "SIZE").Value = .strSIZENAME
                Else
                    strNM = fncGetNM_MyTable(gdtbSIZE, .intSIZENO)
                    mrsMeisai(intArr, "SIZE").Value = .intSIZENO.ToString.PadLeft(4) & " : " & strNM
                End If

                ' A row's stored tax numbers win. The master's effective numbers fill them only
                ' when they are 0.
                If .intTAXNO = 0 Then
                    .intTAXNO = gobjSYOHN.mudtSYOHN(0).EffectiveTaxNo1
                End If
                If .intTAXNO_D = 0 Then
                    .intTAXNO_D = gobjSYOHN.mudtSYOHN(0).EffectiveTaxNoD
                End If

                ' Rates are looked up for the date in txtDDate. Kubn 2 or a negative result forces
                ' the rate to 0.
                .decTAXRATE = GetTaxRate(TaxNo.No1, gobjSYOHN.mudtSYOHN(0), intDenpDate)
                .decTAXRATE_D = GetTaxRate(TaxNo.D, gobjSYOHN.mudtSYOHN(0), intDenpDate)

                If .intTAXKUBN = 2 Or .decTAXRATE < 0 Then .decTAXRATE = 0
                If .intTAXKUBN = 2 Or .decTAXRATE_D < 0 Then .decTAXRATE_D = 0

                mrsMeisai(intArr, "TEIKA").Value = .decTEIKA
                mrsMeisai(intArr, "KOSU").Value = .decKOSU
                mrsMeisai(intArr, "DKIN").Value = .decDKINN
                mrsMeisai(intArr, "DKEI").Value = .decDKEIN
                mrsMeisai(intArr, "UKIN").Value = .decUKIN
                mrsMeisai(intArr, "UKEI").Value = .decUKEI
                mrsMeisai(intArr, "UKINS").Value = .decUKINS
                mrsMeisai(intArr, "KISETU").Value = .intKISETU
                mrsMeisai(intArr, "TAG").Value = .intLABELNO
                mrsMeisai(intArr, "MAISU").Value = .decTAGKOSU

                mrsMeisai(intArr, "chkDelete").Value = .intchkDelete

                If .decUKINN <> 0 Then
                    decRITU = (.decDKINN * 100) / .decUKINN
                    If gint掛率桁数 = 0 Then
                        mrsMeisai(intArr, "KAKERITU").Value = decRITU
                    Else
                        If gintRITU_ROUND = 0 Then
                            mrsMeisai(intArr, "KAKERITU").Value = Math.Truncate(decRITU)
                        ElseIf gintRITU_ROUND = 1 Then
                            mrsMeisai(intArr, "KAKERITU").Value = Math.Round(decRITU, MidpointRounding.AwayFromZero)
                        Else
                            mrsMeisai(intArr, "KAKERITU").Value = Math.Ceiling(decRITU)
                        End If
                    End If
                End If

                ' The tooltip holds "CM1:" and/or a line break plus "CM2:" with table names. When
                ' only CM2 is set, the text starts with a line break.
                strNAME = ""
                If .intCM1 > 0 Then
                    strNAME = "CM1:" & fncGetNM_MyTable(gdtbCM, .intCM1)
                End If
                If .intCM2 > 0 Then
                    strNAME = strNAME & vbNewLine & "CM2:" & fncGetNM_MyTable(gdtbCM, .intCM2)
                End If

                mrsMeisai(intArr, "CM").ToolTipText = strNAME


                ' The orange fill for intERR 99999999 comes before SetForeColor, and the
                ' order-slip Gainsboro fill comes after it.
                If .intERR = 99999999 Then
                    '色付け
                    ChangeRowColor(intArr, Color.Orange)
                End If

                SetForeColor(intArr)


                If bln発注伝票 = True Then
                    ' gobjHACY.mudtM is indexed by the same 1-based row as gudtMeisai. Closed
                    ' order lines become unselectable.
                    If gobjHACY.mudtM(intRow).intSIENDDATE > 0 Then
                        mrsMeisai.Rows(intArr).Selectable = False
                        ChangeRowColor(intArr, Color.Gainsboro)
                    End If
                Else
                    ' For non-order slips, the current quantity, JAN and stored line totals become
                    ' the _Old baselines and the gudtIniValue quantity. The totals are taken as
                    ' they stand in the array and are not recomputed here.
                    gudtIniValue(intRow).decNowSIIRE = .decKOSU
                    .lngJan_Old = .lngJAN
                    .decZKOSU_Old = gudtMeisai(intRow).decKOSU
                    .decZDKEI_Old = gudtMeisai(intRow).decDKEI
                    .decZUKEI_Old = gudtMeisai(intRow).decUKEI

                    ' mintMaxGyo is counted only for slips that are not order slips. It takes the
                    ' highest intGYO, whatever the gaps.
                    If mintMaxGyo < .intGYO Then
                        mintMaxGyo = .intGYO
                    End If

                End If
            End With
        Next

        ' mstrNextFocus is cleared after loading.
        txtUnsou.Enabled = True

        mstrNextFocus = ""

    End Sub
    ''' <summary>
    ''' Sums the rows whose intchkDelete is 0 into the slip totals. Each row's cost and selling
    ''' totals also go into one of three bucket pairs by intTAXKUBN. Rows with any other kubn count
    ''' in the totals but in no bucket.
    ''' </summary>
    Private Sub subTotal_Mrs(Optional ByVal blnDsp As Boolean = True)
        Dim decKOSU As Decimal
        Dim decDKEI As Decimal
        Dim decDKEIS As Decimal
        Dim decDKEIN As Decimal
        Dim decUKEI As Decimal
        Dim decUKEIS As Decimal
        Dim decUKEIN As Decimal

        Dim decTAX As Decimal
        Dim decCheckTAX As Decimal
        Dim i As Integer
        Dim item As TaxPrice
        Dim intDENP As Integer

        Dim intArr As Integer

        decKOSU = 0
        decDKEI = 0
        decDKEIS = 0
        decDKEIN = 0
        decUKEI = 0
        decUKEIS = 0
        decUKEIN = 0
        decTAX = 0
        decCheckTAX = 0

        intDENP = fncCheck_CInt(txtDDate.Text)

        Dim taxprice_D As New List(Of TaxPrice)

        subClearT(gudtGoukei)

        For intArr = 0 To mrsMeisai.RowCount - 2    '表示している列数分ループ
            With gudtMeisai(intArr + 1)
                If .intchkDelete = 0 Then
                    decKOSU = decKOSU + .decKOSU
                    decDKEI = decDKEI + .decDKEI
                    decDKEIS = decDKEIS + .decDKEIS
                    decDKEIN = decDKEIN + .decDKEIN
                    decUKEI = decUKEI + .decUKEI
                    decUKEIS = decUKEIS + .decUKEIS
                    decUKEIN = decUKEIN + .decUKEIN

                    Select Case .intTAXKUBN
                        Case 0
                            gudtGoukei.decSZEI_TAISYO_D = gudtGoukei.decSZEI_TAISYO_D + .decDKEI
                            gudtGoukei.decSZEI_TAISYO_U = gudtGoukei.decSZEI_TAISYO_U + .decUKEI
                            ' Only kubn 0 rows feed taxprice_D, through SetTaxPrice with their
                            ' cost rate and cost total.
                            SetTaxPrice(taxprice_D, .decTAXRATE_D, .decDKEI)

                        Case 1
                            gudtGoukei.decUZEI_TAISYO_D = gudtGoukei.decUZEI_TAISYO_D + .decDKEI
                            gudtGoukei.decUZEI_TAISYO_U = gudtGoukei.decUZEI_TAISYO_U + .decUKEI

                        Case 2
                            gudtGoukei.decHZEI_TAISYO_D = gudtGoukei.decHZEI_TAISYO_D + .decDKEI
                            gudtGoukei.decHZEI_TAISYO_U = gudtGoukei.decHZEI_TAISYO_U + .decUKEI
                    End Select
                End If
            End With
        Next

        ' The labels are reset first. When gintTAXKUBN is not 1, decTAX stays 0 and these defaults
        ' remain.
        lbl税率１.Text = " %"
        lbl税率２.Text = " %"
        lbl消費税１.Text = "0"
        lbl消費税２.Text = "0"

        ' Each entry's tax is its with-tax price minus decSumPrice, computed with gintTAXCOMP. If
        ' an entry of 1000 comes back as 1100, 100 is added to decTAX. Only the first two entries
        ' get labels, but every entry counts in decTAX.
        If gintTAXKUBN = 1 Then
            For i = 0 To taxprice_D.Count - 1

                item = taxprice_D(i)

                decCheckTAX = gobj共通TAX.GetPriceWithTax(item.decSumPrice, item.decTaxRate, 0, gintTAXCOMP)

                decTAX = decTAX + (decCheckTAX - item.decSumPrice)

                If i = 0 Then
                    lbl税率１.Text = item.decTaxRate.ToString & "%"
                    lbl消費税１.Text = (decCheckTAX - item.decSumPrice).ToString("#,##0")
                Else
                    If i = 1 Then
                        lbl税率２.Text = item.decTaxRate.ToString & "%"
                        lbl消費税２.Text = (decCheckTAX - item.decSumPrice).ToString("#,##0")
                    End If
                End If

            Next
        End If

        '総合計の設定
        If blnDsp = True Then
            With Me
                ' The cost and selling labels show the N sums, not the plain sums stored later in
                ' gudtGoukei.
                If gbln数量小数桁 = True Then
                    .lblTkosu.Text = Format(decKOSU, "##,###,###,##0.00")
                Else
                    .lblTkosu.Text = Format(decKOSU, "##,###,###,##0")
                End If
                .lblTDkei.Text = Format(decDKEIN, "##,###,###,##0")

                .lblTUkei.Text = Format(decUKEIN, "##,###,###,##0")

                ' txtTAX is rewritten only when the computed tax differs from the last call. A
                ' hand-typed tax therefore survives recalculations that leave the tax unchanged.
                ' mdecOldTax is updated even when blnDsp is False.
                If mdecOldTax <> decTAX Then
                    .txtTAX.Text = Format(decTAX, "##,###,###,##0")
                End If
            End With
        End If

        mdecOldTax = decTAX

        gudtGoukei.lngTANTO = fncCheck_CLng(txtTanto.Text)
        gudtGoukei.decTKOSU = decKOSU
        gudtGoukei.decTDKEI = decDKEI
        gudtGoukei.decTDKEIS = decDKEIS
        gudtGoukei.decTDKEIN = decDKEIN
        gudtGoukei.decTUKEI = decUKEI
        gudtGoukei.decTUKEIS = decUKEIS
        gudtGoukei.decTUKEIN = decUKEIN
        gudtGoukei.decNEBIKI = 0
        ' An empty freight box counts as 0; subTotal_ALL puts "0" into it after this line.
        gudtGoukei.decSORYO = CDec(fncCheck_CLng(txtUnsou.Text))
        ' The stored tax comes from the box text rather than decTAX, so a typed value is what
        ' gudtGoukei keeps.
        gudtGoukei.decTAXKIN = CDec(fncCheck_CLng(txtTAX.Text))
        gudtGoukei.decTKKEI = gudtGoukei.decTDKEI
        gudtGoukei.decTKKEIS = gudtGoukei.decTDKEIS
        gudtGoukei.decTKKEIN = gudtGoukei.decTDKEIN
        gudtGoukei.decSZEI_TAISYO_K = gudtGoukei.decSZEI_TAISYO_D

        gudtGoukei.decTPKEIN = 0
        gudtGoukei.decTAXKKIN = gudtGoukei.decTAXKIN
        subTotal_ALL()
    End Sub
    ''' <summary>
    ''' The grand total is parsed from the displayed cost total, freight and tax boxes, not from
    ''' gudtGoukei. Empty boxes are first set to "0". For example, 10,000 + 1,000 + 500 gives
    ''' 11,500.
    ''' </summary>
    Private Sub subTotal_ALL()
        Dim intSORYO As Integer
        Dim lngTDKEI As Long
        Dim lngTAX As Long
        Dim lngALL As Long

        lngTDKEI = 0
        lngTAX = 0
        intSORYO = 0

        With Me
            If .lblTDkei.Text = "" Then
                .lblTDkei.Text = "0"
            End If

            If .txtUnsou.Text = "" Then
                .txtUnsou.Text = "0"
            End If

            If .txtTAX.Text = "" Then
                .txtTAX.Text = "0"
            End If

            lngTDKEI = fncCheck_CLng(.lblTDkei.Text)
            intSORYO = fncCheck_CInt(.txtUnsou.Text)
            lngTAX = fncCheck_CLng(.txtTAX.Text)
            lngALL = lngTDKEI + lngTAX + intSORYO

            ' txtGoukei is written only when gblnUse is True or the form is not in new mode, but
            ' mlng総合計額 is always updated.
            If gblnUse = True Or genmMode <> 処理Mode.新規 Then
                .txtGoukei.Text = Format(lngALL, "##,###,###,##0")
            End If
        End With

        mlng総合計額 = lngALL

    End Sub
End Class
