' Validates edits in the detail grid mrsMeisai and copies accepted values into the 1-based row
' array gudtMeisai, where grid row n maps to gudtMeisai(n + 1). fncCheckSet_MrsValue dispatches on
' the current cell's name. Its item-number and department branches hand off to fncCell_HINBAN and
' fncCell_ITEM, which look up the department master, fill tax codes, tax rates and derived prices,
' and lock cells. EnableMRow toggles which cells of a row can be edited and selected, and shades
' odd rows to match. Every check returns 0 to accept and -1 to reject, and message boxes are
' suppressed while mblnChk_Cancel is True, except in fncCell_HINBAN.
Imports GrapeCity.Win.MultiRow
Partial Public Class frmH0322MT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the row from CurrentRow and the cell from CurrentCell rather than from e, so it
    ''' assumes the validating cell is the current one; e supplies only the formatted text, which is
    ''' trimmed before any check. Most branches return early, and reaching the end means the value
    ''' was accepted.
    ''' </summary>
    Private Function fncCheckSet_MrsValue(ByVal sender As Object, ByVal e As GrapeCity.Win.MultiRow.CellValidatingEventArgs) As Integer
        '**************************************************************************
        'ﾒｿｯﾄﾞ:ｾﾙの入力ﾁｪｯｸ;
        'ﾄﾘｶﾞ:ｾﾙの入力ﾁｪｯｸｲﾍﾞﾝﾄ発生;
        '機能:ｾﾙの内容が有効かチェックする;
        '返り:Integer   0:入力値有効;
        '              -1:入力値無効;
        '引き数:e         ;
        '**************************************************************************
        Dim intRowCnt As Integer                     '行カウンター

        Dim strMsg As String
        Dim strCellName As String
        Dim strCellVal As String
        Dim strNOWNAME As String
        Dim intWork As Integer
        Dim blnHinban As Boolean
        Dim intJAN1 As Integer
        Dim intReturn As Integer

        intRowCnt = Me.mrsMeisai.CurrentRow.Index

        strCellVal = Trim(e.FormattedValue)
        strMsg = ""

        ' Grows both arrays to an upper bound of RowCount + 5 whenever their length is not above
        ' RowCount, so index RowCount, the slot of the last grid row, always exists; for example 8
        ' grid rows and a length of 8 become a length of 14. ReDim Preserve keeps existing row
        ' data.
        If gudtMeisai.Length <= Me.mrsMeisai.RowCount Then
            '明細の構造体の数が足りなければ増やします。
            ReDim Preserve gudtMeisai(Me.mrsMeisai.RowCount + 5)
            ReDim Preserve gudtIniValue(Me.mrsMeisai.RowCount + 5)
        End If

        strCellName = Me.mrsMeisai.CurrentCell.Name
        Select Case strCellName

            Case "JAN"
                ' A blank or zero JAN clears a previously stored code, unlocks the row through
                ' EnableMRow, and is accepted without lookup; Val also turns non-numeric text into
                ' 0.
                If CLng(Val(strCellVal)) = 0 Then
                    If gudtMeisai(intRowCnt + 1).lngJAN > 0 Then
                        gudtMeisai(intRowCnt + 1).lngJAN = 0
                        Call EnableMRow(intRowCnt, True)
                    End If
                    Return 0
                End If
                ' fncCheckJAN_Tool gets the raw text and the cancel flag; a negative result
                ' rejects the code before anything in the row is touched.
                intReturn = fncCheckJAN_Tool(strCellVal, mblnChk_Cancel)

                If intReturn < 0 Then
                    Return -1
                End If
                ' Re-entering the code already stored for a row with no error flag is accepted as
                ' is, so leaving an unchanged cell does not run fncCell_JAN again.
                If gudtMeisai(intRowCnt + 1).lngJAN = CLng(Val(strCellVal)) Then
                    If gudtMeisai(intRowCnt + 1).intERR = 0 Then
                        Return 0
                    End If
                End If
                ' fncCell_JAN returns an empty string on success and a message otherwise; the
                ' supplier-mismatch message rejects the value without a box here, while any other
                ' message is shown unless cancelling.
                strMsg = fncCell_JAN(intRowCnt, CLng(Val(strCellVal)))

                If strMsg = gstrMsg仕入先不一致 Then
                    Return -1
                End If

                If Not strMsg = "" Then
                    If Not mblnChk_Cancel Then
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    Return -1
                End If
                ' An orange first cell marks a row in error; a successful lookup recolours it
                ' GreenYellow and clears intERR, which lets the unchanged-code shortcut above
                ' apply next time. Focus then moves to the quantity cell.
                If Me.mrsMeisai.Rows(intRowCnt).Cells(0).Style.BackColor = Color.Orange Then
                    Call ChangeRowColor(intRowCnt, Color.GreenYellow)
                    gudtMeisai(intRowCnt + 1).intERR = 0
                End If
                mstrNextFocus = "KOSU"

            Case "MAKER"
                intJAN1 = CInt(Val(strCellVal))
                ' A zero maker code follows gintMakerZero: 1 stores the supplier text box value as
                ' the maker, 2 stores 0, and otherwise zero is accepted only on the last grid row;
                ' on any other row it falls through to the master lookup below.
                If intJAN1 = 0 And gintMakerZero = 1 Then
                    strCellVal = txtSiire.Text
                    gudtMeisai(intRowCnt + 1).intMAKER = txtSiire.Text
                    Return 0
                ElseIf intJAN1 = 0 And gintMakerZero = 2 Then
                    gudtMeisai(intRowCnt + 1).intMAKER = intJAN1
                    Return 0
                Else
                    If intRowCnt = (Me.mrsMeisai.RowCount - 1) And intJAN1 = 0 Then
                        Return 0
                    End If
                End If

                ' fncGetNM_MyTable returns the text 未登録 for a code missing from the maker table,
                ' which rejects the entry.
                If "未登録" = fncGetNM_MyTable(gdtbMAKER, strCellVal) Then
                    strMsg = "このメーカーコードは登録にありません。"
                    If mblnChk_Cancel = False Then
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    Return -1
                End If

                ' When the maker changes on a row that already has an item number and tab order is
                ' 1, the stored item number is checked again after the new maker is saved; passing
                ' False skips fncCell_HINBAN's unchanged-value shortcut so the check really runs.
                blnHinban = False
                If gudtMeisai(intRowCnt + 1).intMAKER <> intJAN1 And
                    (Not Trim(gudtMeisai(intRowCnt + 1).strHINBAN) = "") Then
                    blnHinban = True
                End If
                gudtMeisai(intRowCnt + 1).intMAKER = intJAN1
                If gintTabOrder = 1 And blnHinban = True Then
                    If fncCell_HINBAN(intRowCnt, gudtMeisai(intRowCnt + 1).strHINBAN, False) <> 0 Then
                        Return -1
                    End If
                End If
            Case "HINBAN"
                ' A blank item number clears the stored one and is accepted without any lookup.
                If strCellVal = "" Then
                    gudtMeisai(intRowCnt + 1).strHINBAN = ""
                    Return 0
                End If

                ' Under tab order 0 an unchanged item number is accepted here; otherwise the
                ' comparison is left to fncCell_HINBAN, which also skips unchanged values when
                ' called from this cell.
                If gintTabOrder = 0 And (gudtMeisai(intRowCnt + 1).strHINBAN = strCellVal) Then
                    Return 0
                End If
                If fncCell_HINBAN(intRowCnt, strCellVal, True) <> 0 Then
                    Return -1
                End If
            Case "BUMON"
                intWork = CInt(Val(strCellVal))
                ' A zero department on the last grid row is accepted so an empty trailing row can
                ' be left; an unchanged positive department is accepted without reloading the
                ' master, and anything else returns fncCell_ITEM's result directly.
                If intRowCnt = (Me.mrsMeisai.RowCount - 1) And intWork = 0 Then
                    Return 0
                End If
                If gudtMeisai(intRowCnt + 1).intBUMON = intWork And 0 < intWork Then
                    Return 0
                End If

                intReturn = fncCell_ITEM(intRowCnt, intWork)

                Return intReturn

            Case "JAN_NM"
                gudtMeisai(intRowCnt + 1).strNAME = strCellVal

            Case "COLOR"
                ' With gblnColorNameType the cell holds free text stored as the colour name;
                ' otherwise it is a numeric code, where 0 is accepted and any other code must be
                ' found in gdtbColor, an unknown code being rejected without a message.
                If gblnColorNameType Then
                    gudtMeisai(intRowCnt + 1).strCOLONAME = strCellVal
                Else
                    intWork = CInt(Val(strCellVal))
                    If intWork = 0 OrElse "未登録" <> fncGetNM_MyTable(gdtbColor, intWork) Then
                        gudtMeisai(intRowCnt + 1).intCOLONO = intWork
                    Else
                        Return -1
                    End If
                End If

            Case "SIZE"
                ' Size follows the same rule as colour, using gblnSizeNameType, the size name
                ' field and gdtbSIZE.
                If gblnSizeNameType Then
                    gudtMeisai(intRowCnt + 1).strSIZENAME = strCellVal
                Else
                    intWork = CInt(Val(strCellVal))
                    If intWork = 0 OrElse "未登録" <> fncGetNM_MyTable(gdtbSIZE, intWork) Then
                        gudtMeisai(intRowCnt + 1).intSIZENO = intWork
                    Else
                        Return -1
                    End If
                End If

            Case "TEIKA"
                ' The price is written to both the tag price and the regular price, so entering it
                ' here overwrites any earlier tag price.
                gudtMeisai(intRowCnt + 1).decTAGTEIKA = Val(strCellVal)
                gudtMeisai(intRowCnt + 1).decTEIKA = Val(strCellVal)

            Case "KOSU"
                ' In new mode a quantity above 0 and below 10000 also becomes the tag count when
                ' no tag count is set yet; for example 12 sets decTAGKOSU to 12, while 0 or 10000
                ' leaves it at 0.
                gudtMeisai(intRowCnt + 1).decKOSU = Val(strCellVal)
                If gudtMeisai(intRowCnt + 1).decTAGKOSU = 0 And genmMode = 処理Mode.新規 Then
                    If gudtMeisai(intRowCnt + 1).decKOSU > 0 And gudtMeisai(intRowCnt + 1).decKOSU < 10000 Then
                        gudtMeisai(intRowCnt + 1).decTAGKOSU = gudtMeisai(intRowCnt + 1).decKOSU
                    End If
                End If
                ' Leaving the quantity on the last grid row appends an empty row while RowCount is
                ' at most gintMAX仕入伝票行; with a limit of 30, a grid of 30 rows grows to 31 and a
                ' grid of 31 stops growing.
                If intRowCnt + 1 = mrsMeisai.RowCount Then
                    If mrsMeisai.RowCount <= gintMAX仕入伝票行 Then
                        '伝票中の一番最後の行の場合は、行を増やす
                        Me.mrsMeisai.RowCount = Me.mrsMeisai.RowCount + 1
                    End If
                End If

            Case "DKIN"
                ' Price entries are passed on as numbers to their own routines, which update the
                ' row.
                Call subCell_DKIN(intRowCnt, Val(strCellVal))

            Case "UKIN"
                Call subCell_UKIN(intRowCnt, Val(strCellVal))

            Case "UKINS"
                Call subCell_UKINS(intRowCnt, Val(strCellVal))

            Case "KISETU"
                ' Season code 0 is stored and accepted without lookup; any other code is looked up
                ' by its text in gdtb季節 and stored only when found.
                intWork = CType(Val(strCellVal), Integer)
                If intWork = 0 Then
                    gudtMeisai(intRowCnt + 1).intKISETU = intWork
                    Return 0
                Else
                    If "未登録" = fncGetNM_MyTable(gdtb季節, strCellVal) Then
                        strMsg = "この季節コードは登録にありません。"
                        If mblnChk_Cancel = False Then
                            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                        End If
                        Return -1
                    Else
                        gudtMeisai(intRowCnt + 1).intKISETU = intWork

                    End If
                End If

            Case "TAG"
                intWork = CInt(Val(strCellVal))
                ' Label 0 becomes 1 when gbln開成商事 is set or tab order is 1, otherwise it stays 0.
                If intWork = 0 Then
                    gudtMeisai(intRowCnt + 1).intLABELNO = 0
                    If gbln開成商事 Or gintTabOrder = 1 Then
                        gudtMeisai(intRowCnt + 1).intLABELNO = 1
                    End If
                    Return 0
                Else
                    ' A nonzero label must equal the numeric value of one of the trimmed
                    ' glstLayOut entries; the first match is stored, and negative codes never
                    ' match because of the positive check.
                    For Each strNOWNAME In glstLayOut
                        If 0 < intWork AndAlso intWork = CInt(Val(Trim(strNOWNAME))) Then
                            gudtMeisai(intRowCnt + 1).intLABELNO = intWork
                            Return 0
                        End If
                    Next

                    strMsg = "このラベルコードは登録にありません。"
                    If mblnChk_Cancel = False Then
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    End If
                    Return -1
                End If

            Case "MAISU"
                ' The sheet count is stored directly as the tag count, overwriting any value
                ' copied from the quantity.
                gudtMeisai(intRowCnt + 1).decTAGKOSU = Val(strCellVal)
        End Select

        Return 0

    End Function

    ''' <summary>
    ''' Sets Enabled and Selectable together for a row's editable cells, with the same rules for
    ''' both. Locking is partial: MAKER and HINBAN stay as they are under tab order 1, BUMON's flags
    ''' are left alone when gbln開成商事 is set and are not locked under tab order 1 or gint部門有効 = 1.
    ''' COLOR, SIZE, TEIKA and KISETU always follow blnEnable.
    ''' </summary>
    Private Sub EnableMRow(intMRow As Integer, blnEnable As Boolean)
        If gintTabOrder = 1 And blnEnable = False Then
        Else
            Me.mrsMeisai(intMRow, "MAKER").Enabled = blnEnable
            Me.mrsMeisai(intMRow, "HINBAN").Enabled = blnEnable
        End If
        If gbln開成商事 = False Then
            If (gintTabOrder = 1 Or gint部門有効 = 1) And blnEnable = False Then
            Else
                Me.mrsMeisai(intMRow, "BUMON").Enabled = blnEnable
            End If
        End If
        ' Unlocking always reaches JAN_NM and DKIN; locking does so only in new mode with tab
        ' order 0 and gblnDraroTix off.
        If blnEnable = True Or
            (genmMode = 処理Mode.新規 And gintTabOrder = 0 And gblnDraroTix = False) Then
            Me.mrsMeisai(intMRow, "JAN_NM").Enabled = blnEnable
            ' When locking, DKIN is locked only for a row whose JAN is 0 or has 13 digits with the
            ' first two equal to gintJan1Hedda; for example with a header of 20, 2012345678901
            ' locks DKIN but 4912345678901 leaves it unchanged. Two characters are compared with
            ' the header's text, so a one-digit header never matches.
            If blnEnable = False Then
                '金額は、納品指定を考慮して処理
                If gudtMeisai(intMRow + 1).lngJAN.ToString = "0" Then
                    Me.mrsMeisai(intMRow, "DKIN").Enabled = blnEnable
                Else
                    If Len(gudtMeisai(intMRow + 1).lngJAN.ToString) = 13 Then
                        If gudtMeisai(intMRow + 1).lngJAN.ToString.Substring(0, 2) = gintJan1Hedda.ToString Then
                            Me.mrsMeisai(intMRow, "DKIN").Enabled = blnEnable
                        End If
                    End If
                End If
            Else
                Me.mrsMeisai(intMRow, "DKIN").Enabled = blnEnable
            End If
        End If
        Me.mrsMeisai(intMRow, "COLOR").Enabled = blnEnable
        Me.mrsMeisai(intMRow, "SIZE").Enabled = blnEnable
        Me.mrsMeisai(intMRow, "TEIKA").Enabled = blnEnable
        Me.mrsMeisai(intMRow, "KISETU").Enabled = blnEnable

        If gintTabOrder = 1 And blnEnable = False Then
        Else
            Me.mrsMeisai(intMRow, "MAKER").Selectable = blnEnable
            Me.mrsMeisai(intMRow, "HINBAN").Selectable = blnEnable
        End If
        If gbln開成商事 = False Then
            If (gintTabOrder = 1 Or gint部門有効 = 1) And blnEnable = False Then
            Else
                Me.mrsMeisai(intMRow, "BUMON").Selectable = blnEnable
            End If
        End If
        If blnEnable = True Or
            (genmMode = 処理Mode.新規 And gintTabOrder = 0 And gblnDraroTix = False) Then
            Me.mrsMeisai(intMRow, "JAN_NM").Selectable = blnEnable

            If blnEnable = False Then
                '金額は、納品指定を考慮して処理
                If gudtMeisai(intMRow + 1).lngJAN.ToString = "0" Then
                    Me.mrsMeisai(intMRow, "DKIN").Selectable = blnEnable
                Else
                    If Len(gudtMeisai(intMRow + 1).lngJAN.ToString) = 13 Then
                        If gudtMeisai(intMRow + 1).lngJAN.ToString.Substring(0, 2) = gintJan1Hedda.ToString Then
                            Me.mrsMeisai(intMRow, "DKIN").Selectable = blnEnable
                        End If
                    End If
                End If
            Else
                Me.mrsMeisai(intMRow, "DKIN").Selectable = blnEnable
            End If
        End If
        Me.mrsMeisai(intMRow, "COLOR").Selectable = blnEnable
        Me.mrsMeisai(intMRow, "SIZE").Selectable = blnEnable
        Me.mrsMeisai(intMRow, "TEIKA").Selectable = blnEnable
        Me.mrsMeisai(intMRow, "KISETU").Selectable = blnEnable

        ' Only odd grid rows change shading: locking sets a solid gradient on the cells, unlocking
        ' resets it to NotSet, and even rows keep their style.
        If intMRow Mod 2 <> 0 Then
            '背景色（設定）
            If blnEnable = True Then
                Me.mrsMeisai(intMRow, "MAKER").Style.GradientStyle = GradientStyle.NotSet
                Me.mrsMeisai(intMRow, "HINBAN").Style.GradientStyle = GradientStyle.NotSet
                Me.mrsMeisai(intMRow, "BUMON").Style.GradientStyle = GradientStyle.NotSet
                If blnEnable = True Or genmMode = 処理Mode.新規 Then
                    Me.mrsMeisai(intMRow, "JAN_NM").Style.GradientStyle = GradientStyle.NotSet
                    Me.mrsMeisai(intMRow, "DKIN").Style.GradientStyle = GradientStyle.NotSet
                End If
                Me.mrsMeisai(intMRow, "COLOR").Style.GradientStyle = GradientStyle.NotSet
                Me.mrsMeisai(intMRow, "SIZE").Style.GradientStyle = GradientStyle.NotSet
                Me.mrsMeisai(intMRow, "TEIKA").Style.GradientStyle = GradientStyle.NotSet
                Me.mrsMeisai(intMRow, "KISETU").Style.GradientStyle = GradientStyle.NotSet
            Else
                Me.mrsMeisai(intMRow, "MAKER").Style.GradientStyle = GradientStyle.Solid
                Me.mrsMeisai(intMRow, "HINBAN").Style.GradientStyle = GradientStyle.Solid
                Me.mrsMeisai(intMRow, "BUMON").Style.GradientStyle = GradientStyle.Solid
                ' When locking, JAN_NM and DKIN get the solid shade only in new mode under tab
                ' order 0; gblnDraroTix and the JAN value used for locking above play no part
                ' here.
                If blnEnable = True Or (genmMode = 処理Mode.新規 And gintTabOrder = 0) Then
                    Me.mrsMeisai(intMRow, "JAN_NM").Style.GradientStyle = GradientStyle.Solid
                    Me.mrsMeisai(intMRow, "DKIN").Style.GradientStyle = GradientStyle.Solid
                End If
                Me.mrsMeisai(intMRow, "COLOR").Style.GradientStyle = GradientStyle.Solid
                Me.mrsMeisai(intMRow, "SIZE").Style.GradientStyle = GradientStyle.Solid
                Me.mrsMeisai(intMRow, "TEIKA").Style.GradientStyle = GradientStyle.Solid
                Me.mrsMeisai(intMRow, "KISETU").Style.GradientStyle = GradientStyle.Solid
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates an item number and, when CheckHinban returns 1, loads the row's current department
    ''' to fill tax class, tax codes and rates and to recompute tax-included prices. Returns -1 for
    ''' double-byte text or a missing department or tax code, and 0 otherwise, including when
    ''' CheckHinban returns anything but 1.
    ''' </summary>
    Private Function fncCell_HINBAN(intMRow As Integer, strHINBAN As String, blnFromHINBAN As Boolean) As Integer

        Dim intRtn As Integer
        Dim strMsg As String

        strMsg = ""
        If fncCheck_2ByteStr(strHINBAN) Then
            strMsg = "全角文字は使用出来ません。"

            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return -1
        End If

        ' The unchanged-value shortcut applies only when called from the HINBAN cell; the MAKER
        ' branch passes False to force the full check.
        If gudtMeisai(intMRow + 1).strHINBAN = Trim(strHINBAN) And blnFromHINBAN = True Then
            Return 0
        End If

        ' The new item number is stored before CheckHinban runs and stays stored whatever it
        ' returns.
        gudtMeisai(intMRow + 1).strHINBAN = strHINBAN

        intRtn = CheckHinban(strHINBAN, intMRow)
        If intRtn = 1 Then
            Dim intTUKI As Integer
            ' A one-element request is built in gobjBumon, keyed by the configured company and the
            ' department code already on the row.
            gobjBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}

            gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
            gobjBumon.mudtBUMON(0).mintCD = gudtMeisai(intMRow + 1).intBUMON
            If gobjBumon.fnc部門_get Then '仕入商品マスターにデータ見つかった
                gudtMeisai(intMRow + 1).intTAXKUBN = gobjBumon.mudtBUMON(0).mintSIRTAX
                ' The tax lookup date comes from the entry date box through fncCheck_CInt, so
                ' rates are taken as of that date.
                intTUKI = fncCheck_CInt(txtDDate.Text)
                With gudtMeisai(intMRow + 1)
                    ' Tax class 2 clears both tax codes and rates; any other class needs both the
                    ' sales and the cost tax code registered for the date, and a missing one jumps
                    ' to the error label with its code in the message.
                    If Not .intTAXKUBN = 2 Then
                        .intTAXNO = gobjBumon.mudtBUMON(0).EffectiveTaxNo1
                        Dim udtTaxData As clsTAXMF.TaxInfo
                        udtTaxData = gobjTaxmf.GetTaxInfo(.intTAXNO, intTUKI)
                        If udtTaxData IsNot Nothing Then
                            .decTAXRATE = udtTaxData.RITU
                        Else
                            strMsg = "売価税コード=" & .intTAXNO.ToString & " の登録がありません。"
                            GoTo ERROR_部門コードNasi
                        End If
                        .intTAXNO_D = gobjBumon.mudtBUMON(0).EffectiveTaxNoD
                        Dim udtTaxDataD As clsTAXMF.TaxInfo
                        udtTaxDataD = gobjTaxmf.GetTaxInfo(.intTAXNO_D, intTUKI)
                        If udtTaxDataD IsNot Nothing Then
                            .decTAXRATE_D = udtTaxDataD.RITU
                        Else
                            strMsg = "原価税コード=" & .intTAXNO_D.ToString & " の登録がありません。"
                            GoTo ERROR_部門コードNasi
                        End If
                        Dim decKIN As Decimal
                        Dim decKINS As Decimal
                        ' A stored tax-included price is replaced only when it differs from the
                        ' recomputation by more than 1, so a value within one unit stays; for
                        ' example a stored 1101 against a computed 1100 is kept, while 1103 is
                        ' replaced.
                        decKIN = gobj共通TAX.GetPriceWithTax(.decDKIN, .decTAXRATE_D, 0, gint端数処理)
                        If Math.Abs(.decDKINS - decKIN) > 1 Then
                            .decDKINS = decKIN
                        End If
                        decKINS = gobj共通TAX.GetPriceWithTax(.decUKIN, .decTAXRATE, 0, gint端数処理)
                        If Math.Abs(.decUKINS - decKINS) > 1 Then
                            .decUKINS = decKINS
                            ' When gint定価は税抜 is 0 the list price follows the new tax-included
                            ' selling price.
                            If gint定価は税抜 = 0 Then
                                .decTEIKA = decKINS
                            End If
                        End If
                    Else
                        .intTAXNO = 0
                        .intTAXNO_D = 0
                        .decTAXRATE = 0
                        .decTAXRATE_D = 0
                    End If
                End With
            Else
                strMsg = "該当の部門コードの登録がありません。"
                GoTo ERROR_部門コードNasi
            End If

            ' A non-blank total label forces tax class 1 unless the department is class 2, the
            ' same rule fncCell_ITEM applies; it runs after the prices above were computed.
            If Not Me.lblSOUGAKU.Text.Trim = "" Then
                If Not (gudtMeisai(intMRow + 1).intTAXKUBN = 2) Then
                    gudtMeisai(intMRow + 1).intTAXKUBN = 1
                End If
            End If
            ' Under tab order 0 a found item locks MAKER and HINBAN; when gint部門有効 is 0, BUMON is
            ' also locked under tab order 0 unless gbln開成商事 is set, and focus moves to the product
            ' name.
            If gintTabOrder = 0 Then
                Me.mrsMeisai(intMRow, "MAKER").Enabled = False
                Me.mrsMeisai(intMRow, "HINBAN").Enabled = False
            End If
            If gint部門有効 = 0 Then
                If gbln開成商事 = False Then
                    If gintTabOrder = 0 Then
                        Me.mrsMeisai(intMRow, "BUMON").Enabled = False
                    End If
                End If
                mstrNextFocus = "JAN_NM"
            End If

        End If
        Return 0

' Reached only by GoTo from the department and tax lookups; the message is shown here even while
' cancelling.
ERROR_部門コードNasi:
        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return -1

    End Function

    Private Function fncCell_ITEM(intMRow As Integer, intBUMON As Integer) As Integer
        '**************************************************************************
        'ﾒｿｯﾄﾞ:ｾﾙ(部門)の点検処理;
        'ﾄﾘｶﾞ:ｾﾙ(部門)の内容が変化した時(CellValidating);
        '機能:該当部門のレコードを部門マスターより取得し、
        '     仕入時の税区分を判断して、税率と金額を計算する;
        '返り:0:入力値有効;
        '    -1:入力値無効;
        'ﾒﾓ:部門が入力されたら一式を取り込む。
        '**************************************************************************
        Dim intRet As Integer
        Dim intKUBN As Integer
        Dim strMsg As String
        Dim intNDATE As Integer
        Dim strWork As String

        ' The result starts at -1 so every early jump to the error label rejects; it becomes 0
        ' once the department passes the consignment checks, and a later message still turns it
        ' back to -1.
        intRet = -1
        strMsg = ""
        intNDATE = fncCheck_CInt(txtDDate.Text)

        gobjBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}

        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
        gobjBumon.mudtBUMON(0).mintCD = intBUMON

        '◆仕入商品マスター取得●部門取得
        If Not gobjBumon.fnc部門_get() Then
            '◆仕入商品マスターにデータ無し●該当部門のレコードが見つかりません
            strMsg = gstrMsg部門未登録
            GoTo ERROR_処理終了
        End If

        '◆仕入商品●委託商品か?
        If ((chkItaku.Checked AndAlso gobjBumon.mudtBUMON(0).mintIKUBN = 0) And gint委託NonCheck = 0) Then
            strMsg = "委託商品ではありません。 登録出来ません。"
            GoTo ERROR_処理終了
        End If
        If ((chkItaku.Checked = False AndAlso gobjBumon.mudtBUMON(0).mintIKUBN = 1) And gint委託NonCheck = 0) Then
            strMsg = "委託商品です。 登録出来ません。"
            GoTo ERROR_処理終了
        End If

        '◆仕入商品マスター取得●必要事項セット
        gudtMeisai(intMRow + 1).intBUMON = intBUMON
        If Trim(gudtMeisai(intMRow + 1).strNAME) = "" Or gbln部門名優先 Then
            gudtMeisai(intMRow + 1).strNAME = gobjBumon.mudtBUMON(0).mstrNM
        End If
        intRet = 0
        intKUBN = gobjBumon.mudtBUMON(0).mintSIRTAX
        ' A non-blank total label forces tax class 1 unless the department is class 2.
        If Not Me.lblSOUGAKU.Text.Trim = "" Then
            If Not (gobjBumon.mudtBUMON(0).mintSIRTAX = 2) Then
                intKUBN = 1
            End If
        End If
        '◆仕入商品マスター取得●対応売上税率&仕入税率をセット
        gobjSYOHN.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
        With gobjSYOHN.mudtSYOHN(0)
            .mintSIRTAX = intKUBN
            .mintBUMON = gobjBumon.mudtBUMON(0).mintCD
            .mintITAK = gobjBumon.mudtBUMON(0).mintIKUBN
            .EffectiveTaxNo1 = gobjBumon.mudtBUMON(0).EffectiveTaxNo1
            .EffectiveTaxNoD = gobjBumon.mudtBUMON(0).EffectiveTaxNoD
        End With

        strWork = ""
        With gudtMeisai(intMRow + 1)
            .intTAXNO = gobjSYOHN.mudtSYOHN(0).EffectiveTaxNo1
            .decTAXRATE = GetTaxRate(TaxNo.No1, gobjSYOHN.mudtSYOHN(0), intNDATE)
            ' Both rate checks write the same message variable, so when both codes are missing
            ' only the cost-side message is shown.
            If .decTAXRATE < 0 Then
                strMsg = "税マスターに該当の売上税コードが在りません"
            End If
            .intTAXNO_D = gobjSYOHN.mudtSYOHN(0).EffectiveTaxNoD
            .decTAXRATE_D = GetTaxRate(TaxNo.D, gobjSYOHN.mudtSYOHN(0), intNDATE)
            If .decTAXRATE_D < 0 Then
                strMsg = "税マスターに該当の仕入税コードが在りません"
            End If
            If gobjCommDB.MultipleTax = 1 Then
                strWork = String.Format(" {0,2}%", .decTAXRATE_D)
            End If
            .intTAXKUBN = intKUBN

            ' The tax class decides which cost price is the input: class 0 derives DKINS from DKIN
            ' with tax added, class 1 derives DKIN from DKINS with tax removed, class 2 copies
            ' DKINS as is, and any other class is rejected.
            Select Case .intTAXKUBN
                Case 0 '(税込)      売価金額を直接入力
                    .decDKINS = gobj共通TAX.GetPriceWithTax(.decDKIN, .decTAXRATE_D, 0, gint端数処理)
                Case 1 '（税抜）　　原価金額を直接入力
                    .decDKIN = gobj共通TAX.GetPriceWithoutTax(.decDKINS, .decTAXRATE_D, 0, gint端数処理)
                Case 2 '（非課税）　原価金額を直接入力
                    .decDKIN = .decDKINS
                Case Else
                    strMsg = "税区分データが不正です。  SIRTAX = " & .intSIRTAX.ToString
            End Select
        End With

' Shared exit: any message rejects the entry and is shown unless mblnChk_Cancel is set; without a
' message the result set above is returned.
ERROR_処理終了:

        If Not strMsg = "" Then
            If Not mblnChk_Cancel Then
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            intRet = -1
        End If
        Return intRet

    End Function

End Class
