Imports GrapeCity.Win.MultiRow

Partial Public Class frmH0322MT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the slip totals from a header record. The quantity label uses two decimals only when
    ''' gbln数量小数桁 is set, so 1234.5 shows as "1,234.50". All amount fields are shown as whole
    ''' numbers with thousands separators.
    ''' </summary>
    Private Sub sub表示_合計項目(ByVal mudtT As clsSITZ.ClsSITZ.Data_T)

        Dim decGoukei As Decimal

        ' The grand total is worked out here rather than read from the record: decTDKEIN plus tax
        ' plus shipping, minus the discount. For example 10,000 + 1,000 + 500 − 200 gives 11,300.
        decGoukei = mudtT.decTDKEIN + mudtT.decTAXKIN + mudtT.decSORYO - mudtT.decNEBIKI

        If gbln数量小数桁 = True Then
            Me.lblTkosu.Text = Format(mudtT.decTKOSU, "##,###,###,##0.00")
        Else
            Me.lblTkosu.Text = Format(mudtT.decTKOSU, "##,###,###,##0")
        End If

        Me.lblTDkei.Text = Format(mudtT.decTDKEIN, "##,###,###,##0")
        Me.lblTUkei.Text = Format(mudtT.decTUKEIN, "##,###,###,##0")
        Me.txtGoukei.Text = Format(decGoukei, "##,###,###,##0")
        Me.txtTAX.Text = Format(mudtT.decTAXKIN, "##,###,###,##0")
        Me.txtUnsou.Text = Format(mudtT.decSORYO, "##,###,###,##0")

    End Sub
    ''' <summary>
    ''' Gets the slip ready for gobjSITZ. It fills the header key from the form fields, then
    ''' completes each grid row's record in gudtMeisai: JAN, order link, totals, names and flags.
    ''' Components of set products are collected into mudtMB. Returns 0 on success. It returns -1
    ''' when a JAN cannot be obtained, or the negative result of fncAdd仕入バラ, which also stops the
    ''' row loop.
    ''' </summary>
    Private Function fncMake仕入Data(ByVal enmMode As 処理Mode) As Integer
        Dim intGyo As Integer
        Dim intKubun As Integer
        Dim intReturn As Integer
        Dim intI As Integer
        Dim strERRMSG As String
        Dim strERRMSG2 As String

        Dim intTenpo As Integer
        Dim udtBARA As List(Of clsSITZ.ClsSITZ.Data_M)

        Dim strJAN_H As String

        intReturn = 0
        intI = 0

        udtBARA = New List(Of clsSITZ.ClsSITZ.Data_M)

        intKubun = (Me.cboKUBUN.SelectedIndex + 1)
        intTenpo = fncCheck_CInt(txtTenpo.Text)

        ' Rows not yet saved get line numbers after the highest one already in use, mintMaxGyo.
        intGyo = mintMaxGyo


        strJAN_H = ""

        Call subTotal_Mrs(True)
        'チェックボックスの処理
        gudtGoukei.intITAK = IIf(chkItaku.Checked = True, 1, 0)
        ' IIf returns Object, so 1 or 0 is converted when it is stored.
        gudtGoukei.intDENPR = IIf(chkPrint.Checked = True, 1, 0)

        ' This checks the global genmMode, not the enmMode parameter. In new mode these gudtGoukei
        ' fields start from zero; otherwise they keep their loaded values.
        If genmMode = 処理Mode.新規 Then
            gudtGoukei.decSKEI = New Decimal(0)
            gudtGoukei.lngTEGATA = 0
            gudtGoukei.intTEDATE = 0
            gudtGoukei.decTESURYO = New Decimal(0)
            gudtGoukei.lngZAN = 0
        End If

        gudtGoukei.strMEMO = txtBiko.Text.TrimEnd()

        ' The category code comes from the combo position. Index 0 gives 1 and index 1 gives 2,
        ' while index 2 gives 3 + 8 = 11.
        If 2 < intKubun Then
            intKubun = intKubun + 8
        End If

        With gobjSITZ
            .mudtKey.intS_DATE = fncCheck_CInt(txtSDate.Text)
            .mudtKey.intTENPO = intTenpo
            .mudtKey.intKUBN = intKubun
            .mudtKey.intSIIRE = fncCheck_CInt(txtSiire.Text)
            .mudtKey.intDDATE = fncCheck_CInt(txtDDate.Text)
            .mudtKey.intDENP = fncCheck_CInt(txtDenp.Text)
            ' Only new mode resets intCYOUAI; in other modes the key keeps the value it already
            ' holds.
            If enmMode = 処理Mode.新規 Then .mudtKey.intCYOUAI = 0
        End With

        ' The grid is zero-based and gudtMeisai is one-based, so grid row intI is record intI + 1.
        ' The grid's last row is not included.
        For intI = 0 To Me.mrsMeisai.RowCount - 2

            If gblnColorNameType = False Then
                With gudtMeisai(intI + 1)
                    If .intCOLONO = 0 Then
                        .strCOLONAME = ""
                    End If
                End With
            End If


            If gblnSizeNameType = False Then
                With gudtMeisai(intI + 1)
                    If .intSIZENO = 0 Then
                        .strSIZENAME = ""
                    End If
                End With
            End If


            With gudtMeisai(intI + 1)

                If .intGYO = 0 Then
                    intGyo = intGyo + 1
                    strJAN_H = intGyo.ToString & .intBUMON.ToString("000")
                Else
                    strJAN_H = .intGYO.ToString & .intBUMON.ToString("000")
                End If

                ' When JAN2 matching is on and the row has no JAN, a matching row in the grid is
                ' tried first, then the product master. A new JAN is generated only if both fail.
                If .lngJAN = 0 And gintJan2Type > 0 Then
                    .lngJAN = fncGetSameJanFromMrs(intI + 1)
                    If .lngJAN <= 0 Then
                        .lngJAN = fncGetSameJanFromSyohn(gudtMeisai(intI + 1), intTenpo)
                    End If
                End If

                ' Flag values: 2 means a JAN was generated here. 1 means an existing JAN is used
                ' while gblnSyohnFlag is off. 0 otherwise.
                .intJAN_Flag = 0

                If .lngJAN = 0 Then
                    .lngJAN = fncGetNewJAN(strJAN_H, .intMAKER)
                    .intJAN_Flag = 2
                    ' A generated JAN of 0 and a result of -2 are the two failure results checked
                    ' here. Either one aborts the whole build with -1 before later rows are
                    ' touched.
                    If .lngJAN = 0 Then
                        strERRMSG = "商品コードの自動取得に失敗しました。"
                        MessageBox.Show(strERRMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return (-1)
                    End If
                    If .lngJAN = -2 Then
                        strERRMSG2 = "ラベル連番の再設定に失敗しました。"
                        MessageBox.Show(strERRMSG2, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return (-1)
                    End If
                Else

                    If gblnSyohnFlag = False Then
                        .intJAN_Flag = 1
                    End If

                End If

                ' The order link is updated before the totals below are overwritten. It reads
                ' decKOSU and the initial values for this record index.
                Call SetUpdateHacyuInfo(intI + 1)

                ' Only non-deleted, error-free rows whose intMKUBN is 1 add components. A negative
                ' result leaves the loop, but the arrays are still assigned below and the negative
                ' value is returned.
                If (.intMKUBN = 1 And .intchkDelete = 0) And .intERR = 0 Then
                    intReturn = fncAdd仕入バラ(gudtMeisai(intI + 1), udtBARA, intTenpo)
                    If intReturn < 0 Then
                        Exit For
                    End If
                End If

                '2016年2月 スパコン対応
                .lngTANTO = fncCheck_CInt(txtTanto.Text)
                .intITAK = gudtGoukei.intITAK
                .intSIRTAX = .intTAXKUBN
                .decKKEI = .decDKEI
                .decKKEIS = .decDKEIS
                ' When intTAXKUBN is 1, decKKEIN takes the S total. Otherwise it takes the plain
                ' total, both copied from the current D totals.
                If .intTAXKUBN = 1 Then
                    .decKKEIN = .decKKEIS
                Else
                    .decKKEIN = .decKKEI
                End If
                .decPKEIN = New Decimal(0)
                .intGENKA = Convert.ToInt32(.decDKIN)

                .strHINKUBNNM = fncGetNM_MyTable(gdtbMAKER, .intMAKER)
                ' The maker name is cut to 20 bytes, not 20 characters.
                .strHINKUBNNM = fncTrimByteSize(.strHINKUBNNM, 20)
                .strKISETUNM = fncGetNM_MyTable(gdtb季節, .intKISETU)
                .strBUMONNM = fncGetNM_MyTable(gdtbBUMON, .intBUMON)

                ' In new mode, memo tag text the row already has is kept. Otherwise a nonzero
                ' intCM1 replaces it with the name from gdtbCM.
                If enmMode = 処理Mode.新規 And Trim(.strMEMO1_TAG) <> "" Then
                ElseIf .intCM1 > 0 Then
                    .strMEMO1_TAG = fncGetNM_MyTable(gdtbCM, .intCM1)
                End If

                If enmMode = 処理Mode.新規 And Trim(.strMEMO2_TAG) <> "" Then
                ElseIf .intCM2 > 0 Then
                    .strMEMO2_TAG = fncGetNM_MyTable(gdtbCM, .intCM2)
                End If

                If gblnDDATEtoNDATE = True Then
                    .intNDATE = fncCheck_CInt(Me.txtDDate.Text)
                End If

                .intTAG_Flag = 0
                ' A tag is printed only when both the tag quantity and the label number are
                ' positive. Delete mode or a deleted row clears the flag again below.
                If (0 < .decTAGKOSU) And (0 < .intLABELNO) Then
                    '値札必要
                    .intTAG_Flag = 2
                End If

                If genmMode = 処理Mode.削除 Or .intchkDelete = 1 Then
                    .intTAG_Flag = 0
                End If


                ' Rows never saved have no previous values, so the _Old tracking fields are
                ' zeroed. Loaded rows keep theirs for comparison.
                If .intGYO = 0 Then
                    .intZKOSIN = 0
                    .lngJan_Old = 0
                    .decZKOSU_Old = 0
                    .decZDKEI_Old = 0
                    .decZUKEI_Old = 0
                End If

                .intALL_DKIN_Chg = 0    '全商品共通単価変更有りを無にする
                .intHINBAN_Flag = 0

                If .strHINBAN <> "" Then
                    .intHINBAN_Flag = 2
                End If

            End With  '//　MultiRow　Set

        Next intI


        ' mudtMB gets Count + 1 elements so that the components can start at index 1. Three
        ' components fill slots 1 to 3 and leave slot 0 empty.
        ReDim gobjSITZ.mudtM(gudtMeisai.Length)
        ReDim gobjSITZ.mudtMB(udtBARA.Count)     '２次元目を０は使用しない

        ' Array assignment copies the reference, so mudtM and gudtMeisai become the same array
        ' from here on.
        gobjSITZ.mudtM = gudtMeisai
        udtBARA.CopyTo(gobjSITZ.mudtMB, 1)      '１次元目が1スタートのため　1スタートのデータと１対１


        Return intReturn


    End Function
    ''' <summary>
    ''' Links record intIndex to its purchase order line. The link is identified by intHDenp and
    ''' intHGyo; if either is 0, the link is cleared and nothing else changes. New mode adds this
    ''' slip's quantity to what was already received. Edit and delete modes reload the order line
    ''' and recompute the received quantity from it.
    ''' </summary>
    Private Sub SetUpdateHacyuInfo(ByVal intIndex As Integer)

        Dim decNowSIIRE As Decimal
        Dim decZankSIIRE As Decimal

        '現在の仕入数　（SITZから来ているデータのため　その数を引いてから算出）
        decNowSIIRE = gudtIniValue(intIndex).decNowSIIRE

        With gudtMeisai(intIndex)

            If 0 = .intHDenp Or 0 = .intHGyo Then
                .intHDenp = 0
                Exit Sub
            End If

            If genmMode = 処理Mode.新規 Then
                .intHSIDate = gobjSITZ.mudtKey.intS_DATE
                ' decNowSIIRE is the quantity already received at load time. For example, 6
                ' received plus 4 on this slip gives 10.
                .intHSIKosu = .decKOSU + decNowSIIRE
                .intHSIDenp = fncCheck_CInt(txtDenp.Text)

                decZankSIIRE = gudtIniValue(intIndex).decH_KOSU - decNowSIIRE   'その他の場所で発注から仕入への引き当てが入っているかもしれない。
                ' The order is marked finished on the slip date once this slip covers what
                ' remains. For an order of 10 with 6 already received, 4 remain, and a quantity of
                ' 4 or more sets intHSIENDDate.
                If decZankSIIRE <= .decKOSU Then
                    .intHSIENDDate = .intHSIDate
                End If
            Else
                .intHSIDate = 0
                .intHSIDenp = 0
                .intHTenpo = gobjSITZ.mudtKey.intTENPO
                .intHSiire = gobjSITZ.mudtKey.intSIIRE
                gobjHACY.mintKaisya = gintIni会社
                gobjHACY.mudtKey.intKAISYA = gintIni会社

                gobjHACY.mudtKey.intS_DATE = .intHSDate     '//H0301004FT.mdlCls.Data_M.intH_DATE
                gobjHACY.mudtKey.intDENP = .intHDenp            '//H0301004FT.mdlCls.Data_M.intHDenp
                gobjHACY.mudtKey.intTENPO = .intHTenpo      '//H0301004FT.mdlCls.Data_M.intTENPO
                gobjHACY.mudtKey.intKUBN = 1
                gobjHACY.mudtKey.intSIIRE = .intHSiire          '//H0301004FT.mdlCls.Data_M.intSIIRE

                ' The reloaded line must exist and carry the same JAN; otherwise the link is
                ' dropped by zeroing intHDenp.
                If gobjHACY.FncHACYU_DATA_Get(.intHGyo) = True AndAlso 0 < gobjHACY.mintM_Read_Max AndAlso gobjHACY.mudtM(1).lngJAN = .lngJAN Then
                    '発注読込存在
                    If .intchkDelete = 1 Or genmMode = 処理Mode.削除 Then
                        '要注意（マイナス　＊＊＊＊） 入力と逆に戻す時
                        .intHSIKosu = .intHSIKosu - CInt(gobjHACY.mudtM(1).decSIKOSU - decNowSIIRE)
                    Else
                        ' The value loaded at start is taken out of the order's received total and
                        ' the current quantity is added. For example, 8 received, of which 3 came
                        ' from this slip, with the quantity now 5, gives 8 − 3 + 5 = 10.
                        .intHSIKosu = (gobjHACY.mudtM(1).decSIKOSU - decNowSIIRE) + .decKOSU
                    End If

                    ' The end date is set when the received total reaches the order quantity and
                    ' cleared when it falls below. This is how edits can reopen a finished order.
                    If gobjHACY.mudtM(1).decKOSU <= .intHSIKosu Then
                        .intHSIENDDate = gobjSITZ.mudtKey.intS_DATE
                    Else
                        .intHSIENDDate = 0
                    End If
                Else
                    .intHDenp = 0
                End If
            End If

        End With

    End Sub
    ''' <summary>
    ''' Checks again the rows marked with intERR 99999999 that are not deleted. A row passes when
    ''' its product exists and has no delete date, or its JAN is 0, and its department exists. A
    ''' passing row has intERR cleared and its grid row coloured GreenYellow. Rows that fail keep
    ''' their marker.
    ''' </summary>
    Private Sub subCheckUpdateMeisaiErr()
        Dim blnRtn As Boolean
        Dim intI As Integer
        Dim intMRowIndex As Integer
        Dim intTenpo As Integer

        intTenpo = fncCheck_CInt(txtTenpo.Text)

        ' Both lookups use a single element at index 0 as the query key and the result.
        ReDim gobjSYOHN.mudtSYOHN(0)
        ReDim gobjBumon.mudtBUMON(0)

        For intI = 1 To Me.mrsMeisai.RowCount - 1

            With gudtMeisai(intI)
                If .intERR = 99999999 And .intchkDelete = 0 Then

                    If 0 < .lngJAN Then

                        gobjSYOHN.mudtSYOHN(0).mintKAISYA = gintIni会社
                        gobjSYOHN.mudtSYOHN(0).mintTENPO = intTenpo
                        gobjSYOHN.mudtSYOHN(0).mlngCD = .lngJAN
                        blnRtn = gobjSYOHN.fnc商品_get
                        If blnRtn = True Then
                            If gobjSYOHN.mudtSYOHN(0).mintDELDATE <> 0 Then
                                blnRtn = False
                            End If
                        End If
                    Else
                        blnRtn = True
                    End If

                    If blnRtn = True Then
                        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                        gobjBumon.mudtBUMON(0).mintCD = .intBUMON
                        blnRtn = gobjBumon.fnc部門_get
                        If blnRtn = True Then
                            .intERR = 0
                            ' Records here are one-based and grid rows zero-based, hence the minus
                            ' one.
                            intMRowIndex = intI - 1
                            Me.mrsMeisai.Rows(intMRowIndex).BackColor = Color.GreenYellow
                        End If
                    End If

                End If
            End With

        Next

    End Sub
    ''' <summary>
    ''' Looks for another non-deleted row with the same HINBAN. intIn_MRow and the result are
    ''' zero-based grid indexes, and the result is -1 when there is no match. With a match in grid
    ''' row 2, a call for row 2 skips it and returns -1, or another match if there is one.
    ''' </summary>
    Private Function fncCheckSameHINBAN(ByVal strHINBAN As String, ByVal intIn_MRow As Integer) As Integer
        Dim intList As Integer
        Dim intMRow As Integer

        For intList = 0 To Me.mrsMeisai.RowCount - 2

            intMRow = intList + 1

            With gudtMeisai(intMRow)
                If .intchkDelete = 0 Then
                    If intIn_MRow <> intList Then
                        If strHINBAN = .strHINBAN Then
                            Return intList
                        End If
                    End If

                End If
            End With

        Next

        Return -1

    End Function
    ''' <summary>
    ''' Searches only the rows before intCheckGyo. Returns a one-based array index, or -1.
    ''' </summary>
    Private Function fncCheckSameHINBAN2(ByVal strHINBAN As String, ByVal intCheckGyo As Integer) As Integer
        Dim intIndex As Integer

        ' When intCheckGyo is 1 or less the loop does not run and -1 is returned. Deleted rows
        ' never count as a match.
        For intIndex = 1 To intCheckGyo - 1

            With gudtMeisai(intIndex)
                If strHINBAN = .strHINBAN And .intchkDelete = 0 Then
                    Return intIndex
                End If
            End With

        Next

        Return -1
    End Function
    ''' <summary>
    ''' Looks for an earlier non-deleted entry in gobjSITZ.mudtM whose HINBAN, colour and size names
    ''' and all four prices equal those of entry intCheckIndex. It returns the JAN of the first such
    ''' entry, or -1. Only indexes below intCheckIndex are searched.
    ''' </summary>
    Private Function fncGetJanCheckSameDataSITZ(ByVal intCheckIndex As Integer) As Long
        Dim intIndex As Integer
        Dim udtCheckData As clsSITZ.ClsSITZ.Data_M

        udtCheckData = gobjSITZ.mudtM(intCheckIndex)

        For intIndex = 1 To intCheckIndex - 1
            With gobjSITZ.mudtM(intIndex)
                If .strHINBAN = udtCheckData.strHINBAN _
                    And .strCOLONAME = udtCheckData.strCOLONAME _
                    And .strSIZENAME = udtCheckData.strSIZENAME _
                    And .decUKIN = udtCheckData.decUKIN _
                    And .decUKINS = udtCheckData.decUKINS _
                    And .decDKIN = udtCheckData.decDKIN _
                    And .decDKINS = udtCheckData.decDKINS _
                     And .intchkDelete = 0 Then

                    Return (.lngJAN)
                End If
            End With
        Next

        Return (-1)
    End Function
    ''' <summary>
    ''' Returns the one-based index of the first non-deleted row that has a tag quantity but no
    ''' label number. 0 means that no row needs fixing or that the check is switched off by
    ''' gintTagDisable. 0 can mean "none" because indexes start at 1.
    ''' </summary>
    Private Function CheckTagValue() As Integer
        Dim intMRow As Integer
        Dim intList As Integer

        If gintTagDisable > 0 Then
            Return 0
        End If

        For intList = 0 To Me.mrsMeisai.RowCount - 2

            intMRow = intList + 1

            With gudtMeisai(intMRow)
                If .intLABELNO = 0 And 0 < .decTAGKOSU And .intchkDelete = 0 Then
                    Return intMRow
                End If
            End With
        Next

        Return 0

    End Function
    ''' <summary>
    ''' Checks a JAN typed into grid row intMRow (zero-based) and loads its product into the row.
    ''' Returns an error message, or an empty string once every check passes. The row's JAN flag is
    ''' set to 2 first, and subSet_MeisaiArray later sets it to 1 on success.
    ''' </summary>
    Private Function fncCell_JAN(ByVal intMRow As Integer, ByVal lngJAN As Long) As String
        Dim intZeikbn As Integer
        Dim strMsg As String
        Dim intTenpo As Integer
        Dim int売上日 As Integer

        fncCell_JAN = ""
        strMsg = ""
        intTenpo = fncCheck_CInt(txtTenpo.Text)
        gudtMeisai(intMRow + 1).intJAN_Flag = 2

        ReDim gobjSYOHN.mudtSYOHN(0)


        With gobjSYOHN.mudtSYOHN(0)
            .mintKAISYA = gintIni会社
            .mintTENPO = intTenpo
            .mlngCD = lngJAN
        End With

        If gobjSYOHN.fnc商品_get = False Then
            Return (gstrMsg商品未登録)
        ElseIf gobjSYOHN.mudtSYOHN(0).mintDELDATE <> 0 Then
            Return (gstrMsg商品未登録)
        End If

        ' A supplier mismatch is only asked about when cancel checking is off and gblnDiffSiire is
        ' set. Answering No, or the default button, rejects the JAN.
        If gobjSYOHN.mudtSYOHN(0).mintSIIRE <> fncCheck_CInt(txtSiire.Text) Then
            If mblnChk_Cancel = False Then
                If gblnDiffSiire = True Then
                    If DialogResult.No = MessageBox.Show(gstrMsg仕入先不一致, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) Then
                        Return (gstrMsg仕入先不一致)
                    End If
                End If
            End If
        End If

        ' Unless gint委託NonCheck is nonzero, the product's consignment flag must agree with the
        ' checkbox. A checked box needs a nonzero flag, and an unchecked box rejects flag 1.
        If gint委託NonCheck = 0 Then
            If chkItaku.Checked = True Then
                If gobjSYOHN.mudtSYOHN(0).mintITAK = 0 Then
                    Return "委託商品ではありません。 登録出来ません。"
                End If

            ElseIf gobjSYOHN.mudtSYOHN(0).mintITAK = 1 Then
                Return "委託商品です。 登録出来ません。"
            End If
        End If


        ' Set products, SETKUB 1, also have their components checked.
        If gobjSYOHN.mudtSYOHN(0).mintSETKUB = 1 Then
            strMsg = fncCheck_Bara(intTenpo, lngJAN)
            If strMsg <> "" Then
                Return (strMsg)
            End If
        End If

        ReDim gobjBumon.mudtBUMON(0)
        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
        gobjBumon.mudtBUMON(0).mintCD = gobjSYOHN.mudtSYOHN(0).mintBUMON
        If gobjBumon.fnc部門_get = False Then
            Return (gstrMsg部門未登録)
        Else
            With gobjBumon.mudtBUMON(0)
                ' A product tax kind of 9 takes the department's purchase tax kind instead.
                If gobjSYOHN.mudtSYOHN(0).mintSIRTAX = 9 Then
                    intZeikbn = gobjBumon.mudtBUMON(0).mintSIRTAX
                Else
                    intZeikbn = gobjSYOHN.mudtSYOHN(0).mintSIRTAX
                End If
            End With
        End If


        ' While tax-inclusive total display is on, every kind except tax-exempt becomes 1.
        If Me.lblSOUGAKU.Text.Trim() <> "" Then
            '総額表示
            If intZeikbn <> 2 Then
                intZeikbn = 1
            End If
        End If

        Select Case intZeikbn
            Case 0, 1, 2
                '0 = 外税     1= 内税   2=非課税
            Case Else
                Return (gstrMsg税区分不正)
        End Select

        Dim strTAX2 As String

        strTAX2 = ""

        int売上日 = fncCheck_CInt(Me.txtDDate.Text)

        ''売上日の税率が必要となる
        With gudtMeisai(intMRow + 1)
            ' Both rates are looked up for the date in txtDDate. A negative rate means the tax
            ' code is missing from the tax master and ends the check with a message.
            .intTAXNO = gobjSYOHN.mudtSYOHN(0).EffectiveTaxNo1
            .decTAXRATE = GetTaxRate(TaxNo.No1, gobjSYOHN.mudtSYOHN(0), int売上日)
            If .decTAXRATE < 0 Then
                Return "税マスターに該当の売上税コードが在りません"
            End If

            .intTAXNO_D = gobjSYOHN.mudtSYOHN(0).EffectiveTaxNoD
            .decTAXRATE_D = GetTaxRate(TaxNo.D, gobjSYOHN.mudtSYOHN(0), int売上日)
            If .decTAXRATE_D < 0 Then
                Return "税マスターに該当の仕入税コードが在りません"
            End If

        End With


        If gobjCommDB.MultipleTax = 1 Then
            With gudtMeisai(intMRow + 1)
                strTAX2 = String.Format(" {0,2}%", .decTAXRATE_D)
            End With

        End If

        ' The resolved tax kind is written back into the product copy, so that subSet_MeisaiArray
        ' stores it in intTAXKUBN and intSIRTAX.
        gobjSYOHN.mudtSYOHN(0).mintSIRTAX = intZeikbn


        '//仮設定　新規時の付加の設定


        Call subSet_MeisaiArray(intMRow, gobjSYOHN.mudtSYOHN(0))

        Call EnableMRow(intMRow, False)

    End Function
    ''' <summary>
    ''' Copies product master fields into record intMRow + 1. intMRow is the zero-based grid row.
    ''' The fields that hold the row's totals, quantity and line number are kept.
    ''' </summary>
    Private Sub subSet_MeisaiArray(ByVal intMRow As Integer, ByVal udtSYOHN As clsSYOHN.mclsSYOHN.Data)


        With gudtMeisai(intMRow + 1)

            .intLine = intMRow + 1
            .intMKUBN = udtSYOHN.mintSETKUB
            .intBGYO = 0

            .lngTANTO = fncCheck_CInt(Me.txtTanto.Text)
            .intMAKER = udtSYOHN.mintMAKER
            .intBUMON = udtSYOHN.mintBUMON
            .lngJAN = udtSYOHN.mlngCD

            ' Special-sale and intZKOSIN values are reset only for rows never saved.
            If .intGYO = 0 Then
                .intTOKUBAI = 0
                .intZKOSIN = 0
            End If

            .intHAHOU = gint発注方法
            .intITAK = udtSYOHN.mintITAK
            .intTAXKUBN = udtSYOHN.mintSIRTAX
            .decDKIN = udtSYOHN.mdecDKIN
            .decDKINS = udtSYOHN.mdecDKINS
            .decUKIN = udtSYOHN.mdecUKIN
            .decUKINS = udtSYOHN.mdecUKINS
            .strHINBAN = udtSYOHN.mstrHINBAN
            .intCOLONO = udtSYOHN.mintCOLONO
            .intSIZENO = udtSYOHN.mintSIZENO
            .intKISETU = udtSYOHN.mintKISETU

            ' The K totals are taken from the row's current D totals, and decPKEIN starts at zero.
            .decKKEI = .decDKEI
            .decKKEIS = .decDKEIS
            .decKKEIN = .decDKEIN
            .decPKEIN = New Decimal(0)

            .intKIKAKCD1 = udtSYOHN.mintKIKAKCD1
            .intKIKAKCD2 = udtSYOHN.mintKIKAKCD2
            .intKIKAKCD3 = udtSYOHN.mintKIKAKCD3
            .intKIKAKCD4 = udtSYOHN.mintKIKAKCD4
            .intKIKAKCD5 = udtSYOHN.mintKIKAKCD5
            .intKIKAKCD6 = udtSYOHN.mintKIKAKCD6

            .intHINKUBN1 = udtSYOHN.mintHINKUBN1
            .intHINKUBN2 = udtSYOHN.mintKIKAKCD2        'intHINKUBN2というメンバー無い
            .intGENKA = udtSYOHN.mintGENKA              'intGENKA=原価

            .intPRES = udtSYOHN.mintPRES

            .intMGyo = 0
            .intJAN_Flag = 1        ''' 1:

            .strNAME = udtSYOHN.mstrNM

            .strCOLONAME = udtSYOHN.mstrCOLOR
            .strSIZENAME = udtSYOHN.mstrSSIZE
            .strKISETUNM = udtSYOHN.mstrCOLOR           ''ticket#10001分　20120229

            .intSIRTAX = udtSYOHN.mintSIRTAX

            .decTAGTEIKA = udtSYOHN.mdecTEIKA
            .decTEIKA = udtSYOHN.mdecTEIKA
        End With

    End Sub
    ''' <summary>
    ''' Builds an Oracle-style query for the non-deleted products of one company with the given
    ''' HINBAN, maker and entered supplier, cheapest first by DKIN. NVL turns NULL numbers into 0
    ''' and NULL texts into a space.
    ''' </summary>
    Private Function MakeSQLJanList(ByVal strHinban As String, ByVal intMaker As Integer) As String
        Dim strSQL As String

        strSQL = ""

        strSQL = " select "
        strSQL = strSQL + "   NVL(A.CD      ,0  ) as JAN   "
        strSQL = strSQL + "  ,NVL(A.DKIN    ,0  ) as DKIN  "
        strSQL = strSQL + "  ,NVL(A.UKIN    ,0  ) as UKIN  "
        strSQL = strSQL + "  ,NVL(A.TEIKA   ,0  ) as TEIKA "
        strSQL = strSQL + "  ,NVL(A.COLOR   ,' ') as COLOR "
        strSQL = strSQL + "  ,NVL(A.SSIZE   ,' ') as SSIZE "
        strSQL = strSQL + "  ,NVL(A.ESDATE  ,0  ) as ESDATE"
        strSQL = strSQL + " from SYOHN A "
        strSQL = strSQL + " where "
        strSQL = strSQL + "       A.KAISYA  = " & gintIni会社
        strSQL = strSQL + "   and A.DELDATE = 0 "
        ' When gintSyohnTenpoLock is 0, products of the entered store are used; otherwise store 0
        ' is used.
        If gintSyohnTenpoLock = 0 Then
            strSQL = strSQL + "   and A.TENPO   = " & fncCheck_CInt(txtTenpo.Text).ToString
        Else
            strSQL = strSQL + "   and A.TENPO   = 0"
        End If
        ' Quotes in HINBAN are doubled so that the value stays inside the SQL string literal. For
        ' example O'NE becomes 'O''NE'.
        strSQL = strSQL + "   and A.HINBAN = '" & Replace(strHinban, "'", "''") & "'"
        strSQL = strSQL + "   and A.MAKER = " & intMaker.ToString
        strSQL = strSQL + "   and A.SIIRE = " & fncCheck_CInt(Me.txtSiire.Text).ToString
        strSQL = strSQL + " order by DKIN"

        Return strSQL

    End Function

End Class
