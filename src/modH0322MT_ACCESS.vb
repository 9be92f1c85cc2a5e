'***********************************************************************************
' 仕入伝票入力 (H0322MT) DB処理モジュール
'   システム設定の読込、商品コードの付番、セット商品の展開、商品の仕入日付更新、税率、伝票印刷
'***********************************************************************************
Imports System.Drawing.Printing
Imports Oracle.DataAccess.Client

''' <summary>
''' The print state below is module-wide and shared by fncMakePrintSQL, fncMakeNowSQL, fncPrint and
''' subPrintPage, so only one print can run at a time.
''' </summary>
Public Module modH0322MT_ACCESS

    '伝票印刷の条件 (fncMakePrintSQL / fncMakeNowSQL で決め、fncPrint / fncUpdatePrintFlg で結び付ける)
    Private mintPrtKaisya As Integer
    Private mintPrtTenpo As Integer
    Private mintPrtSEQ As Integer

    '印刷中のデータ (PrintPage で使う)
    Private mdtbPrt As DataTable
    ''' <summary>
    ''' The page list is built in fncPrint before printing starts. The last value marks where the
    ''' totals are printed.
    ''' </summary>
    Private mlstPage As List(Of Integer())      '頁ごとの {開始行, 行数, 伝票の最終頁なら 1}
    ''' <summary>
    ''' This is the index of the next page to draw. fncPrint sets it to 0 and subPrintPage advances
    ''' it.
    ''' </summary>
    Private mintPage As Integer
    Private mobjPrtFP As cntFkeyPanel.cntFkeyPanel
    Private mfntPrt As Font
    Private Const C_PAGE_LINES As Integer = 40  '1 頁の明細行数

#Region " システム設定 "
    ''' <summary>
    ''' 会社のシステム設定 (SYSTM: SYSKEY = 変数名, SYSVAL = 値) をグローバル変数に読み込む。
    ''' 表に無い設定は初期値のまま。正常時 ""、異常時は表示するメッセージを返す。
    ''' </summary>
    Public Function fncInitDB() As String
        Dim strSQL As String = "SELECT SYSKEY, SYSVAL FROM SYSTM WHERE KAISYA = :KAISYA"
        Dim dtb As DataTable

        Try
            ' Rows come back as SYSKEY and SYSVAL pairs for the logged-in company only.
            dtb = New clsSITZ.ClsDBCmd().fncTable(strSQL, "KAISYA", gintIni会社)
        Catch ex As Exception
            gobjCommDB.psbログ出力("ERR " & gstrPGMID & " " & ex.Message & " SQL=" & strSQL)
            Return "システム設定の読み込みに失敗しました。" & vbCrLf & ex.Message
        End Try

        ' With no rows every global keeps its default, and only the message tells the caller.
        If dtb.Rows.Count = 0 Then
            Return "システム設定(SYSTM)が登録されていません。  会社 = " & gintIni会社.ToString
        End If

        For Each row As DataRow In dtb.Rows
            ' SYSVAL is read with Val, so "1" gives 1 and "" or text gives 0. The same number
            ' feeds both the integer and the Boolean settings.
            Dim intVal As Integer = CInt(Val(fncStr(row("SYSVAL")).Trim))
            Dim blnVal As Boolean = (intVal <> 0)

            ' Keys are matched exactly after trimming, and unknown keys are ignored. Because there
            ' is no ORDER BY, a key repeated in SYSTM takes whichever row comes last.
            Select Case row("SYSKEY").ToString.Trim
                Case "gintJan1Type" : gintJan1Type = intVal
                Case "gintJan2Type" : gintJan2Type = intVal
                Case "gintJan1Hedda" : gintJan1Hedda = intVal
                Case "gintMAX仕入伝票行" : gintMAX仕入伝票行 = intVal
                Case "gintTabOrder" : gintTabOrder = intVal
                Case "gint掛率桁数" : gint掛率桁数 = intVal
                Case "gint端数処理" : gint端数処理 = intVal
                Case "gintRITU_ROUND" : gintRITU_ROUND = intVal
                Case "gintSyohnTenpoLock" : gintSyohnTenpoLock = intVal
                Case "gintMakerZero" : gintMakerZero = intVal
                Case "gint部門有効" : gint部門有効 = intVal
                Case "gintTagDisable" : gintTagDisable = intVal
                Case "gintCheckSDATE" : gintCheckSDATE = intVal
                Case "gintCheckDDATE" : gintCheckDDATE = intVal
                Case "gintCheck差額" : gintCheck差額 = intVal
                Case "gintLockDate" : gintLockDate = intVal
                Case "gint委託NonCheck" : gint委託NonCheck = intVal
                Case "gint定価は税抜" : gint定価は税抜 = intVal
                Case "gblnColorNameType" : gblnColorNameType = blnVal
                Case "gblnSizeNameType" : gblnSizeNameType = blnVal
                Case "gblnDDATEtoNDATE" : gblnDDATEtoNDATE = blnVal
                Case "gblnDiffSiire" : gblnDiffSiire = blnVal
                Case "gblnDraroTix" : gblnDraroTix = blnVal
                Case "gblnEnableLockDate_SDate" : gblnEnableLockDate_SDate = blnVal
                Case "gblnEnableLockDate_DDate" : gblnEnableLockDate_DDate = blnVal
                Case "gblnSyohnFlag" : gblnSyohnFlag = blnVal
                Case "gblnUse" : gblnUse = blnVal
                Case "gbln原価小数桁" : gbln原価小数桁 = blnVal
                Case "gbln数量小数桁" : gbln数量小数桁 = blnVal
                Case "gbln部門名優先" : gbln部門名優先 = blnVal
                Case "gbln開成商事" : gbln開成商事 = blnVal
                ' This setting goes onto the shared DB object rather than into a global of this
                ' module.
                Case "MultipleTax" : gobjCommDB.MultipleTax = intVal
            End Select
        Next

        Return ""
    End Function
#End Region

#Region " 商品コード付番 "
    ''' <summary>
    ''' 商品マスターにある同じ商品 (メーカー・品番・カラー・サイズ、gintJan2Type = 2 は部門・原価・売価も同じ) の
    ''' 商品コード。無い時 0。
    ''' </summary>
    Public Function fncGetSameJanFromSyohn(ByVal udtMeisai As clsSITZ.ClsSITZ.Data_M, ByVal intTenpo As Integer) As Long
        Dim strSQL As String
        Dim lngCD As Long = 0

        ' The name-type flags choose text or code comparison. For example, with gblnColorNameType
        ' True, the COLOR text is compared and COLONO is ignored.
        strSQL = "SELECT CD FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND DELDATE = 0" &
                 " AND MAKER = :MAKER AND HINBAN = :HINBAN" &
                 If(gblnColorNameType, " AND COLOR = :COLOR", " AND COLONO = :COLONO") &
                 If(gblnSizeNameType, " AND SSIZE = :SSIZE", " AND SIZENO = :SIZENO") &
                 If(gintJan2Type = 2, " AND BUMON = :BUMON AND DKIN = :DKIN AND UKIN = :UKIN", "") &
                 " ORDER BY CD"
        With udtMeisai
            ' Every parameter is passed whatever the conditions chose. Strings are trimmed and
            ' Nothing becomes "". If no row is found, lngCD stays 0.
            clsSITZ.ClsDBCmd.fncReadRow(strSQL, Sub(dr) lngCD = CLng(dr("CD")),
                "KAISYA", gintIni会社, "TENPO", fncSyohnTenpo(intTenpo), "MAKER", .intMAKER, "HINBAN", If(.strHINBAN, "").Trim,
                "COLOR", If(.strCOLONAME, "").Trim, "COLONO", .intCOLONO, "SSIZE", If(.strSIZENAME, "").Trim, "SIZENO", .intSIZENO,
                "BUMON", .intBUMON, "DKIN", .decDKIN, "UKIN", .decUKIN)
        End With
        Return lngCD
    End Function

    ''' <summary>
    ''' 新しい商品コード (gintJan1Hedda で始まる 13 桁、チェックデジット付き、SYOHN に無いもの)。
    ''' gintJan1Type 2 : ヘッダ + 伝票番号(6桁) + strJAN_H(行 + 部門3桁)、
    ''' 3 : ヘッダ + メーカー(3桁) + 連番、その他 : ヘッダ + 連番 (連番は COUNTER の 'JAN')。
    ''' 作れない時 0、連番の桁あふれで 1 に戻せない時 -2。
    ''' </summary>
    Public Function fncGetNewJAN(ByVal strJAN_H As String, ByVal intMAKER As Integer) As Long
        Dim strHead As String = gintJan1Hedda.ToString
        Dim strCode As String
        Dim lngNo As Long
        Dim intWidth As Integer

        ' Type 2 builds 1 header digit, then the 6-digit voucher number, then strJAN_H. The total
        ' must be exactly 12, so a one-digit header needs a 5-character strJAN_H.
        If gintJan1Type = 2 Then
            If gobjSITZ.mudtKey.intDENP < 0 OrElse gobjSITZ.mudtKey.intDENP > 999999 Then Return 0
            strCode = strHead & gobjSITZ.mudtKey.intDENP.ToString("000000") & strJAN_H
            If strCode.Length <> 12 Then Return 0
            strCode &= fncCheckDigit(strCode).ToString
            ' Type 2 does not retry: a code that is already in use, or cannot be checked, returns
            ' 0.
            Return If(fncJanUsed(CLng(strCode)), 0L, CLng(strCode))
        End If

        If gintJan1Type = 3 Then
            ' The maker must fit three digits, for example 45 becomes "045".
            If intMAKER < 0 OrElse intMAKER > 999 Then Return 0
            strHead &= intMAKER.ToString("000")
        End If
        ' The sequence fills whatever remains of the 12 digits. For example, header "2" leaves 11
        ' digits, and header "2" with maker "045" leaves 8.
        intWidth = 12 - strHead.Length
        ' A header of 12 or more characters leaves no room for a sequence, so no code can be made.
        If intWidth < 1 Then Return 0

        '使用済みのコードは飛ばして次の連番を使う
        For intTry As Integer = 1 To 1000
            ' The maximum is all nines for the width, for example width 8 allows up to 99999999.
            lngNo = fncNextJanNo(CLng(10 ^ intWidth) - 1)
            ' A 0 or -2 from fncNextJanNo is passed straight to the caller.
            If lngNo <= 0 Then Return lngNo
            ' For example, header "2", number 42 and width 11 give "200000000042", and the check
            ' digit is then appended.
            strCode = strHead & lngNo.ToString.PadLeft(intWidth, "0"c)
            strCode &= fncCheckDigit(strCode).ToString
            If Not fncJanUsed(CLng(strCode)) Then Return CLng(strCode)
        Next
        Return 0
    End Function

    'COUNTER の 'JAN' を 1 進めて返す。lngMax を超えたら 1 に戻す。失敗 0、1 に戻せない時 -2
    Private Function fncNextJanNo(ByVal lngMax As Long) As Long
        Dim db As New clsSITZ.ClsDBCmd
        Dim lngNo As Long
        Dim trn As OracleTransaction = Nothing

        Try
            ' The counter read and any reset share one transaction, so they are committed or
            ' rolled back together.
            trn = gobjCommDB.mcnnMate.BeginTransaction()
            db.mcmd.Transaction = trn
            lngNo = db.fncCounter(gintIni会社, "JAN")

            ' A number too wide for the free digits makes the counter start again from 1.
            If lngNo > lngMax Then
                '桁あふれ: 1 に戻す
                Dim intCnt As Integer = -1
                Try
                    ' The stored counter is set to 1 and this call returns 1.
                    intCnt = db.fncExec("UPDATE COUNTER SET CNTNO = 1 WHERE KAISYA = :KAISYA AND CNTKEY = :CNTKEY", "KAISYA", gintIni会社, "CNTKEY", "JAN")
                Catch ex As Exception
                    gobjCommDB.psbログ出力ERR(gstrPGMID, db.mstrSQL, ex)
                End Try
                ' The reset must change exactly one row. If it does not, the rollback also undoes
                ' the counter read, and -2 is returned.
                If intCnt <> 1 Then
                    trn.Rollback()
                    Return -2
                End If
                lngNo = 1
            End If
            trn.Commit()
            Return lngNo
        Catch ex As Exception
            ' trn is still Nothing if BeginTransaction itself failed.
            If trn IsNot Nothing Then trn.Rollback()
            gobjCommDB.psbログ出力ERR(gstrPGMID, db.mstrSQL, ex)
            Return 0
        End Try
    End Function

    '商品コードが SYOHN (全店舗) で使われていれば True (読めない時も True)
    Private Function fncJanUsed(ByVal lngJAN As Long) As Boolean
        Dim strSQL As String = "SELECT COUNT(*) FROM SYOHN WHERE KAISYA = :KAISYA AND CD = :CD"
        Try
            ' The count covers every store of the company, not just one, so a new code cannot
            ' match any store's product.
            Return CLng(New clsSITZ.ClsDBCmd().fncScalar(strSQL, "KAISYA", gintIni会社, "CD", lngJAN)) > 0
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
            ' A read failure counts as "used", so fncGetNewJAN moves on to the next number, or
            ' returns 0 for type 2.
            Return True
        End Try
    End Function

    '商品を全店共通で持つ時は店舗 0
    Friend Function fncSyohnTenpo(ByVal intTenpo As Integer) As Integer
        ' For example, with the lock set store 5 gives 0, and with the lock at 0 it gives 5.
        Return If(gintSyohnTenpoLock <> 0, 0, intTenpo)
    End Function
#End Region

#Region " セット商品 "
    ''' <summary>
    ''' セット商品の行 udtMeisai の構成品 (SETMF) を 1 品 1 行で lstBARA に加え、加えた行数を返す。失敗時は負。
    ''' 構成品の行: 数量 = 構成数量 × セット数量、intBGYO = セット行の行番号、商品の内容は商品マスターから。
    ''' </summary>
    Public Function fncAdd仕入バラ(ByVal udtMeisai As clsSITZ.ClsSITZ.Data_M, ByVal lstBARA As List(Of clsSITZ.ClsSITZ.Data_M), ByVal intTenpo As Integer) As Integer
        Dim dtb As DataTable = fncGetSETMF(udtMeisai.lngJAN, intTenpo)
        ' The loop overwrites the shared product and department arrays. The Finally block puts
        ' these saved arrays back on every exit, including each early Return -1.
        Dim udtSaveS() As clsSYOHN.mclsSYOHN.Data = gobjSYOHN.mudtSYOHN
        Dim udtSaveB() As clsBUMON.mclsBUMON.Data = gobjBumon.mudtBUMON
        Dim udtS As clsSYOHN.mclsSYOHN.Data
        ' Tax rates are taken as of the voucher's DDATE.
        Dim intDate As Integer = gobjSITZ.mudtKey.intDDATE
        Dim intCnt As Integer = 0

        ' A failed read (Nothing) and a set with no components both return -1 before anything is
        ' added.
        If dtb Is Nothing OrElse dtb.Rows.Count = 0 Then
            gobjCommDB.psbログ出力("セット構成品がありません JAN=" & udtMeisai.lngJAN.ToString)
            Return -1
        End If

        Try
            For Each row As DataRow In dtb.Rows
                '構成品の商品マスター
                ReDim gobjSYOHN.mudtSYOHN(0)
                gobjSYOHN.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSYOHN.mudtSYOHN(0).mintTENPO = intTenpo
                gobjSYOHN.mudtSYOHN(0).mlngCD = CLng(row("BARACD"))
                ' An unknown or deleted component stops the expansion. Lines already added for
                ' earlier components stay in lstBARA.
                If gobjSYOHN.fnc商品_get() = False OrElse gobjSYOHN.mudtSYOHN(0).mintDELDATE <> 0 Then
                    gobjCommDB.psbログ出力("セット構成品が未登録です JAN=" & row("BARACD").ToString)
                    Return -1
                End If
                udtS = gobjSYOHN.mudtSYOHN(0)

                '税区分 9 は部門の税区分
                If udtS.mintSIRTAX = 9 Then
                    ' A product tax kubun of 9 is replaced by the department's SIRTAX, which is
                    ' read through the same shared array.
                    ReDim gobjBumon.mudtBUMON(0)
                    gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                    gobjBumon.mudtBUMON(0).mintCD = udtS.mintBUMON
                    If gobjBumon.fnc部門_get() = False Then Return -1
                    udtS.mintSIRTAX = gobjBumon.mudtBUMON(0).mintSIRTAX
                End If

                Dim udtB As New clsSITZ.ClsSITZ.Data_M
                With udtB
                    .intLine = udtMeisai.intLine
                    .intGYO = 0
                    .intBGYO = If(udtMeisai.intGYO > 0, udtMeisai.intGYO, udtMeisai.intLine)
                    .intMKUBN = udtS.mintSETKUB
                    .lngJAN = udtS.mlngCD
                    ' For example, 2 per set times 3 sets ordered gives a quantity of 6.
                    .decKOSU = CDec(row("KOSU")) * udtMeisai.decKOSU
                    .lngTANTO = udtMeisai.lngTANTO
                    .intITAK = udtMeisai.intITAK
                    .intHAHOU = udtMeisai.intHAHOU
                    .intNDATE = udtMeisai.intNDATE
                    .intchkDelete = 0
                    .intJAN_Flag = If(gblnSyohnFlag, 0, 1)

                    .strNAME = udtS.mstrNM
                    .intMAKER = udtS.mintMAKER
                    .intBUMON = udtS.mintBUMON
                    .strHINBAN = udtS.mstrHINBAN
                    .intCOLONO = udtS.mintCOLONO
                    .intSIZENO = udtS.mintSIZENO
                    .strCOLONAME = udtS.mstrCOLOR
                    .strSIZENAME = udtS.mstrSSIZE
                    .intKISETU = udtS.mintKISETU
                    .decTEIKA = udtS.mdecTEIKA
                    .intPRES = udtS.mintPRES
                    .intHINKUBN1 = udtS.mintHINKUBN1
                    .intHINKUBN2 = udtS.mintKIKAKCD2
                    .intKIKAKCD1 = udtS.mintKIKAKCD1
                    .intKIKAKCD2 = udtS.mintKIKAKCD2
                    .intKIKAKCD3 = udtS.mintKIKAKCD3
                    .intKIKAKCD4 = udtS.mintKIKAKCD4
                    .intKIKAKCD5 = udtS.mintKIKAKCD5
                    .intKIKAKCD6 = udtS.mintKIKAKCD6
                    ' The maker name is cut to at most 20 Shift-JIS bytes.
                    .strHINKUBNNM = fncTrimByteSize(fncGetNM_MyTable(gdtbMAKER, .intMAKER), 20)
                    .strKISETUNM = fncGetNM_MyTable(gdtb季節, .intKISETU)
                    .strBUMONNM = fncGetNM_MyTable(gdtbBUMON, .intBUMON)

                    '税
                    .intTAXKUBN = udtS.mintSIRTAX
                    .intSIRTAX = udtS.mintSIRTAX
                    .intTAXNO = udtS.EffectiveTaxNo1
                    .intTAXNO_D = udtS.EffectiveTaxNoD
                    .decTAXRATE = GetTaxRate(TaxNo.No1, udtS, intDate)
                    .decTAXRATE_D = GetTaxRate(TaxNo.D, udtS, intDate)
                    ' GetTaxRate returns -1 when the tax code is not found for the date, which
                    ' fails the whole expansion.
                    If .decTAXRATE < 0 OrElse .decTAXRATE_D < 0 Then
                        gobjCommDB.psbログ出力("税マスターに該当の税コードが在りません JAN=" & udtS.mlngCD.ToString)
                        Return -1
                    End If
                    ' Tax kubun 2 keeps the codes but zeroes both rates.
                    If .intTAXKUBN = 2 Then
                        .decTAXRATE = 0
                        .decTAXRATE_D = 0
                    End If

                    '単価と金額 (内税 1 は税込の単価で表示金額を作る)
                    .decDKIN = udtS.mdecDKIN
                    .decDKINS = udtS.mdecDKINS
                    .decUKIN = udtS.mdecUKIN
                    .decUKINS = udtS.mdecUKINS
                    ' For kubun 1 the displayed prices are the tax-inclusive ones, and for other
                    ' kubun they are the base prices.
                    .decDKINN = If(.intTAXKUBN = 1, .decDKINS, .decDKIN)
                    .decUKINN = If(.intTAXKUBN = 1, .decUKINS, .decUKIN)
                    ' For example, DKIN 123.4 times 3 is 370.2, which gives 370 with mode 0 and
                    ' 371 with mode 1.
                    .decDKEI = fncRound(.decDKIN * .decKOSU, 0, gintRound原価)
                    .decDKEIS = fncRound(.decDKINS * .decKOSU, 0, gintRound原価)
                    .decDKEIN = fncRound(.decDKINN * .decKOSU, 0, gintRound原価)
                    .decUKEI = fncRound(.decUKIN * .decKOSU, 0, gintRound売価)
                    .decUKEIS = fncRound(.decUKINS * .decKOSU, 0, gintRound売価)
                    .decUKEIN = fncRound(.decUKINN * .decKOSU, 0, gintRound売価)
                    .decKKEI = .decDKEI
                    .decKKEIS = .decDKEIS
                    .decKKEIN = If(.intTAXKUBN = 1, .decKKEIS, .decKKEI)
                    .decPKEIN = 0
                    ' Convert.ToInt32 rounds halves to even, so 12.5 gives 12 and 13.5 gives 14.
                    .intGENKA = Convert.ToInt32(.decDKIN)
                End With
                lstBARA.Add(udtB)
                intCnt += 1
            Next
            Return intCnt
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, "fncAdd仕入バラ", ex)
            Return -1
        Finally
            gobjSYOHN.mudtSYOHN = udtSaveS
            gobjBumon.mudtBUMON = udtSaveB
        End Try
    End Function

    ''' <summary>
    ''' セット商品 lngJAN の構成品 (SETMF) がすべて削除されていない商品なら ""、そうでなければメッセージ。
    ''' </summary>
    Public Function fncCheck_Bara(ByVal intTenpo As Integer, ByVal lngJAN As Long) As String
        Dim dtb As DataTable = fncGetSETMF(lngJAN, intTenpo)

        If dtb Is Nothing Then Return "セット商品の構成品を読み込めませんでした。"
        If dtb.Rows.Count = 0 Then Return "セット商品の構成品が登録されていません。"
        For Each row As DataRow In dtb.Rows
            ' SYOHNCD is DBNull when the left join found no product with that code in the store.
            If IsDBNull(row("SYOHNCD")) Then
                Return "セット商品の構成品 " & row("BARACD").ToString & " は商品未登録です。"
            ElseIf CInt(row("DELDATE")) <> 0 Then
                Return "セット商品の構成品 " & row("BARACD").ToString & " は削除されています。"
            End If
        Next
        Return ""
    End Function

    'セット商品の構成品 (BARACD, KOSU) と構成品の商品 (SYOHNCD, DELDATE: 無い時 NULL)。読めない時 Nothing
    Private Function fncGetSETMF(ByVal lngJAN As Long, ByVal intTenpo As Integer) As DataTable
        ' The left join keeps components that have no product row, so fncCheck_Bara can report
        ' them. TENPO goes through fncSyohnTenpo.
        Dim strSQL As String = "SELECT S.BARACD, S.KOSU, Y.CD AS SYOHNCD, Y.DELDATE FROM SETMF S" &
                               " LEFT JOIN SYOHN Y ON Y.KAISYA = S.KAISYA AND Y.TENPO = :TENPO AND Y.CD = S.BARACD" &
                               " WHERE S.KAISYA = :KAISYA AND S.CD = :CD ORDER BY S.GYO"
        Try
            Return New clsSITZ.ClsDBCmd().fncTable(strSQL, "KAISYA", gintIni会社, "TENPO", fncSyohnTenpo(intTenpo), "CD", lngJAN)
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
            Return Nothing
        End Try
    End Function
#End Region

#Region " 商品の仕入日付・発注残 "
    ''' <summary>
    ''' 商品の初回仕入日 (SSDATE)・最終仕入日 (ESDATE)・発注残数 (HKOSU) を読む。商品が無い・読めない時 False。
    ''' </summary>
    Public Function fncGet_SS_ES_DATE(ByVal udtKey As clsSITZ.ClsSITZ.Data_Key, ByVal lngJAN As Long, ByRef intSSDATE As Integer, ByRef intESDATE As Integer, ByRef decZKOSU As Decimal) As Boolean
        Dim row As DataRow = Nothing
        ' fncReadRow returning False means there is no product row or the read failed, and the
        ' ByRef outputs are left untouched.
        If Not clsSITZ.ClsDBCmd.fncReadRow("SELECT SSDATE, ESDATE, HKOSU FROM SYOHN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD",
                                           Sub(dr) row = dr, "KAISYA", gintIni会社, "TENPO", fncSyohnTenpo(udtKey.intTENPO), "CD", lngJAN) Then Return False
        ' DBNull dates and quantity read as 0.
        intSSDATE = fncInt(row("SSDATE"))
        intESDATE = fncInt(row("ESDATE"))
        decZKOSU = fncDec(row("HKOSU"))
        Return True
    End Function

    ''' <summary>
    ''' 商品の SSDATE・ESDATE・HKOSU を書き、更新した商品数を返す (失敗 -1)。
    ''' intSSDATE = 999 (intESDATE = 伝票の処理日 + 999) は日付を商品の仕入伝票 (区分 1, 11) から求め直す。
    ''' それ以外は読んだ日付に伝票の処理日を含める。decZKOSU = -99999 は発注残数を変えない。
    ''' </summary>
    Public Function fncUpDate_SS_ES_DATE(ByVal udtKey As clsSITZ.ClsSITZ.Data_Key, ByVal lngJAN As Long, ByVal intSSDATE As Integer, ByVal intESDATE As Integer, ByVal decZKOSU As Decimal) As Integer
        Dim db As New clsSITZ.ClsDBCmd
        Dim intTenpo As Integer = fncSyohnTenpo(udtKey.intTENPO)

        Try
            ' 999 is a marker meaning the dates should be rebuilt from the vouchers rather than
            ' from the values passed in.
            If intSSDATE = 999 Then
                ' MIN and MAX always return one row. A product with no live lines of kubun 1 or 11
                ' gives NULLs, which become 0. When TENPO is 0, vouchers from every store count.
                Dim row As DataRow = db.fncTable("SELECT MIN(H.S_DATE) AS SSDATE, MAX(H.S_DATE) AS ESDATE FROM SITZ H" &
                                                 " INNER JOIN SITZM M ON M.KAISYA = H.KAISYA AND M.SEQ = H.SEQ" &
                                                 " WHERE M.KAISYA = :KAISYA AND M.JAN = :CD AND H.KUBN IN (1, 11)" &
                                                 " AND M.CHKDELETE = 0 AND (:TENPO = 0 OR H.TENPO = :TENPO)",
                                                 "KAISYA", gintIni会社, "TENPO", intTenpo, "CD", lngJAN).Rows(0)
                intSSDATE = fncInt(row("SSDATE"))
                intESDATE = fncInt(row("ESDATE"))
            ElseIf udtKey.intS_DATE > 0 Then
                ' For example, a product never bought before has SSDATE 0 and ESDATE 0, and both
                ' become the voucher's S_DATE.
                If intSSDATE = 0 OrElse udtKey.intS_DATE < intSSDATE Then intSSDATE = udtKey.intS_DATE
                If udtKey.intS_DATE > intESDATE Then intESDATE = udtKey.intS_DATE
            End If

            ' The result is the number of rows updated, so a missing product gives 0. HKOSU is
            ' passed even when the SQL leaves it out.
            Return db.fncExec("UPDATE SYOHN SET SSDATE = :SSDATE, ESDATE = :ESDATE" &
                              If(decZKOSU = -99999D, "", ", HKOSU = :HKOSU") &
                              " WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND CD = :CD",
                              "KAISYA", gintIni会社, "TENPO", intTenpo, "CD", lngJAN, "SSDATE", intSSDATE, "ESDATE", intESDATE, "HKOSU", decZKOSU)
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, db.mstrSQL, ex)
            Return -1
        End Try
    End Function
#End Region

#Region " 税 "
    ''' <summary>
    ''' 商品の有効税コード (No1 = 売上、D = 仕入) の intDate 時点の税率 (パーセント)。税コードが無い時 -1。
    ''' </summary>
    Public Function GetTaxRate(ByVal enmTaxNo As TaxNo, ByVal udtSYOHN As clsSYOHN.mclsSYOHN.Data, ByVal intDate As Integer) As Decimal
        Dim intTaxNo As Integer
        Dim objTax As clsTAXMF.TaxInfo

        Select Case enmTaxNo
            Case TaxNo.No1 : intTaxNo = udtSYOHN.EffectiveTaxNo1
            Case Else : intTaxNo = udtSYOHN.EffectiveTaxNoD
        End Select

        ' The tax master is looked up by code and date, and no match gives -1.
        objTax = gobjTaxmf.GetTaxInfo(intTaxNo, intDate)
        If objTax Is Nothing Then Return -1
        Return objTax.RITU
    End Function

    ''' <summary>税率別の集計に金額を加える (無い税率は新しく加える)。</summary>
    Public Sub SetTaxPrice(ByVal lst As List(Of TaxPrice), ByVal decTaxRate As Decimal, ByVal decPrice As Decimal)
        For Each item As TaxPrice In lst
            ' Decimal equality ignores scale, so 10 and 10.0 fall into the same entry. For
            ' example, rates 10, 8 and 10 give two entries.
            If item.decTaxRate = decTaxRate Then
                item.decSumPrice += decPrice
                Exit Sub
            End If
        Next
        lst.Add(New TaxPrice With {.decTaxRate = decTaxRate, .decSumPrice = decPrice})
    End Sub

    ''' <summary>伝票合計をクリアする。</summary>
    Public Sub subClearT(ByRef udtT As clsSITZ.ClsSITZ.Data_T)
        ' The ByRef argument is replaced with a newly constructed Data_T.
        udtT = New clsSITZ.ClsSITZ.Data_T
    End Sub
#End Region

#Region " 伝票印刷 "
    ''' <summary>
    ''' BGYO = 0 leaves out the component lines that fncAdd仕入バラ links to a set line, and CHKDELETE =
    ''' 0 leaves out deleted lines. Header columns repeat on every detail row.
    ''' </summary>
    Private Const C_PRINT_SQL As String =
        "SELECT H.SEQ, H.KUBN, H.TENPO, T.NM AS TENPONM, H.SIIRE, S.NM AS SIIRENM, H.S_DATE, H.DDATE, H.DENP," &
        " H.TANTO, N.NM AS TANTONM, H.TKOSU, H.TDKEIN, H.TAXKIN, H.SORYO," &
        " M.GYO, M.JAN, M.NAME, M.COLONO, M.COLONAME, M.SIZENO, M.SIZENAME, M.KOSU, M.DKINN, M.DKEIN, M.UKIN" &
        " FROM SITZ H INNER JOIN SITZM M ON M.KAISYA = H.KAISYA AND M.SEQ = H.SEQ" &
        " LEFT JOIN TENPO T ON T.KAISYA = H.KAISYA AND T.CD = H.TENPO" &
        " LEFT JOIN SIIRE S ON S.KAISYA = H.KAISYA AND S.CD = H.SIIRE" &
        " LEFT JOIN TANTO N ON N.KAISYA = H.KAISYA AND N.CD = H.TANTO" &
        " WHERE H.KAISYA = :KAISYA AND M.BGYO = 0 AND M.CHKDELETE = 0"

    ''' <summary>会社・店舗の印刷待ち伝票 (DENPR = 1) と明細の SQL (:KAISYA, :TENPO は fncPrint が結び付ける)。</summary>
    Public Function fncMakePrintSQL(ByVal intTenpo As Integer) As String
        mintPrtKaisya = gintIni会社
        mintPrtTenpo = intTenpo
        ' DENPR = 1 selects only vouchers waiting to be printed. Ordering by SEQ keeps each
        ' voucher's lines together for the page split.
        Return C_PRINT_SQL & " AND H.TENPO = :TENPO AND H.DENPR = 1 ORDER BY H.SEQ, M.GYO"
    End Function

    ''' <summary>画面の伝票 (gobjSITZ.mudtKey.intSEQ) と明細の SQL (:KAISYA, :SEQ は fncPrint が結び付ける)。</summary>
    Public Function fncMakeNowSQL() As String
        mintPrtKaisya = gintIni会社
        mintPrtSEQ = gobjSITZ.mudtKey.intSEQ
        Return C_PRINT_SQL & " AND H.SEQ = :SEQ ORDER BY H.SEQ, M.GYO"
    End Function

    ''' <summary>
    ''' strSQL の伝票を画面のプリンタに印刷する (伝票ごとに改頁)。印刷した時 True、対象が無い・失敗した時 False。
    ''' </summary>
    Public Function fncPrint(ByVal objFP As cntFkeyPanel.cntFkeyPanel, ByVal strSQL As String) As Boolean
        ' The calling panel must sit on a frmH0322MT, because its lblPrinter gives the printer
        ' name.
        Dim frm As frmH0322MT = TryCast(objFP.FindForm(), frmH0322MT)
        Dim intStart As Integer = 0

        Try
            mdtbPrt = New clsSITZ.ClsDBCmd().fncTable(strSQL, "KAISYA", mintPrtKaisya, "TENPO", mintPrtTenpo, "SEQ", mintPrtSEQ)
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
            MessageBox.Show("印刷データの読み込みに失敗しました。" & vbCrLf & ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        If mdtbPrt.Rows.Count = 0 Then
            MessageBox.Show("印刷対象の伝票がありません。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        '頁割り: 伝票ごとに C_PAGE_LINES 行ずつ
        mlstPage = New List(Of Integer())
        For intI As Integer = 1 To mdtbPrt.Rows.Count
            ' The loop goes up to Count so the last voucher is closed off. OrElse stops Rows(intI)
            ' from being read at that index. For example, 45 lines of one voucher and 10 of the
            ' next give {0,40,0}, {40,5,1} and {45,10,1}.
            If intI = mdtbPrt.Rows.Count OrElse Not mdtbPrt.Rows(intI)("SEQ").Equals(mdtbPrt.Rows(intStart)("SEQ")) Then
                For intP As Integer = intStart To intI - 1 Step C_PAGE_LINES
                    Dim intCnt As Integer = Math.Min(C_PAGE_LINES, intI - intP)
                    mlstPage.Add(New Integer() {intP, intCnt, If(intP + intCnt = intI, 1, 0)})
                Next
                intStart = intI
            End If
        Next

        ' The PrintPage handler reads only module fields, so they are set before Print is called.
        mintPage = 0
        mobjPrtFP = objFP
        mfntPrt = New Font(fncPrintFont(), 9.0F)
        Try
            Using doc As New PrintDocument
                '画面に表示しているプリンタ (無ければ通常使うプリンタ)
                doc.PrinterSettings.PrinterName = fncCheckPrinter(frm.lblPrinter.Text.Trim)
                doc.DocumentName = "仕入伝票"
                ' StandardPrintController prints without the progress dialog, and progress is
                ' shown on the panel instead.
                doc.PrintController = New StandardPrintController
                AddHandler doc.PrintPage, AddressOf subPrintPage
                ' Print runs synchronously and raises PrintPage once for each page until
                ' HasMorePages is False.
                doc.Print()
            End Using
            Return True
        Catch ex As Exception
            gobjCommDB.psbログ出力("ERR " & gstrPGMID & " 伝票印刷 " & ex.Message)
            MessageBox.Show("伝票の印刷に失敗しました。" & vbCrLf & ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            ' The font is disposed on every path. The panel is cleared so a later print does not
            ' update a stale control.
            mfntPrt.Dispose()
            mobjPrtFP = Nothing
        End Try
    End Function

    '日本語の等幅フォント (無ければ汎用等幅)
    Private Function fncPrintFont() As FontFamily
        ' Names are tried in this order, and the first installed family found is used.
        For Each strName As String In New String() {"MS Gothic", "ＭＳ ゴシック", "IPAGothic", "IPAゴシック"}
            For Each fam As FontFamily In FontFamily.Families
                If fam.Name = strName Then Return fam
            Next
        Next
        Return FontFamily.GenericMonospace
    End Function

    '1 頁を描く (座標はポイント: Mono の印刷は PageUnit が Point の時だけ文字の位置が正しい)
    Private Sub subPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        ' MarginBounds are in hundredths of an inch and a point is 1/72 inch, so 0.72 converts
        ' them. For example, 100 becomes 72.
        Dim rc As New RectangleF(e.MarginBounds.X * 0.72F, e.MarginBounds.Y * 0.72F, e.MarginBounds.Width * 0.72F, e.MarginBounds.Height * 0.72F)
        Dim intPage() As Integer = mlstPage(mintPage)
        ' All rows on a page belong to one voucher, so the page's first row supplies the header
        ' fields.
        Dim rowH As DataRow = mdtbPrt.Rows(intPage(0))
        Dim sngH As Single
        Dim sngY As Single = rc.Top
        Dim strQty As String = If(gbln数量小数桁, "#,##0.00", "#,##0")
        Dim strCost As String = If(gbln原価小数桁, "#,##0.00", "#,##0")
        '列: JAN, 品名, カラー, サイズ, 数量, 原価, 原価金額, 売価 (左端の割合と右寄せ)
        Dim sngCol() As Single = {0.0F, 0.18F, 0.43F, 0.53F, 0.61F, 0.69F, 0.78F, 0.9F, 1.0F}
        Dim blnRight() As Boolean = {False, False, False, False, True, True, True, True}

        ' The unit must be set before GetHeight so that line heights come out in points.
        g.PageUnit = GraphicsUnit.Point
        sngH = mfntPrt.GetHeight(g) * 1.3F
        Using fntTitle As New Font(mfntPrt.FontFamily, 16.0F, FontStyle.Bold), pen As New Pen(Color.Black, 0.5F),
              sfCenter As New StringFormat With {.Alignment = StringAlignment.Center}, sfRight As New StringFormat With {.Alignment = StringAlignment.Far}
            g.DrawString("仕　入　伝　票　（" & fncKubunNM(fncInt(rowH("KUBN"))) & "）", fntTitle, Brushes.Black, New RectangleF(rc.Left, sngY, rc.Width, fntTitle.GetHeight(g) * 1.2F), sfCenter)
            ' The page count covers the whole print job, not each voucher.
            g.DrawString("頁 " & (mintPage + 1).ToString & " / " & mlstPage.Count.ToString, mfntPrt, Brushes.Black, New RectangleF(rc.Left, sngY, rc.Width, sngH), sfRight)
            sngY += fntTitle.GetHeight(g) * 1.6F

            g.DrawString("店舗　：" & fncInt(rowH("TENPO")).ToString & " " & fncStr(rowH("TENPONM")).Trim &
                         "　　仕入先：" & fncInt(rowH("SIIRE")).ToString & " " & fncStr(rowH("SIIRENM")).Trim, mfntPrt, Brushes.Black, rc.Left, sngY)
            sngY += sngH
            g.DrawString("処理日付：" & fncDate(rowH("S_DATE")) & "　伝票日付：" & fncDate(rowH("DDATE")) &
                         "　伝票番号：" & fncInt(rowH("DENP")).ToString &
                         "　担当者：" & fncStr(rowH("TANTO")).Trim & " " & fncStr(rowH("TANTONM")).Trim, mfntPrt, Brushes.Black, rc.Left, sngY)
            sngY += sngH * 1.5F

            subPrintRow(g, rc, sngY, sngH, sngCol, blnRight, New String() {"JANコード", "品名", "カラー", "サイズ", "数量", "原価", "原価金額", "売価"})
            sngY += sngH
            g.DrawLine(pen, rc.Left, sngY, rc.Right, sngY)
            sngY += sngH * 0.2F

            For intI As Integer = intPage(0) To intPage(0) + intPage(1) - 1
                Dim row As DataRow = mdtbPrt.Rows(intI)
                Dim strColor As String = fncStr(row("COLONAME")).Trim
                Dim strSize As String = fncStr(row("SIZENAME")).Trim
                ' When the name-type flags are off, codes are looked up in the master table. A
                ' code of 0 keeps the name stored on the line.
                If gblnColorNameType = False AndAlso fncInt(row("COLONO")) <> 0 Then strColor = fncGetNM_MyTable(gdtbColor, fncInt(row("COLONO")))
                If gblnSizeNameType = False AndAlso fncInt(row("SIZENO")) <> 0 Then strSize = fncGetNM_MyTable(gdtbSIZE, fncInt(row("SIZENO")))
                subPrintRow(g, rc, sngY, sngH, sngCol, blnRight, New String() {
                    fncStr(row("JAN")).Trim, fncStr(row("NAME")).Trim, strColor, strSize,
                    fncDec(row("KOSU")).ToString(strQty), fncDec(row("DKINN")).ToString(strCost),
                    fncDec(row("DKEIN")).ToString("#,##0"), fncDec(row("UKIN")).ToString("#,##0")})
                sngY += sngH
            Next
            g.DrawLine(pen, rc.Left, sngY, rc.Right, sngY)

            '伝票の最終頁に合計
            If intPage(2) = 1 Then
                ' The totals come from the voucher header, and the grand total adds tax and
                ' freight to the cost total.
                Dim decDKEIN As Decimal = fncDec(rowH("TDKEIN"))
                Dim decTAX As Decimal = fncDec(rowH("TAXKIN"))
                Dim decSORYO As Decimal = fncDec(rowH("SORYO"))
                sngY += sngH * 0.2F
                subPrintRow(g, rc, sngY, sngH, sngCol, blnRight, New String() {"", "合計", "", "",
                    fncDec(rowH("TKOSU")).ToString(strQty), "", decDKEIN.ToString("#,##0"), ""})
                sngY += sngH * 1.5F
                g.DrawString("消費税：" & decTAX.ToString("#,##0") & "　　運賃：" & decSORYO.ToString("#,##0") &
                             "　　総合計：" & (decDKEIN + decTAX + decSORYO).ToString("#,##0"), mfntPrt, Brushes.Black,
                             New RectangleF(rc.Left, sngY, rc.Width, sngH), sfRight)
            End If
        End Using

        mintPage += 1
        e.HasMorePages = (mintPage < mlstPage.Count)

        If mobjPrtFP IsNot Nothing Then
            ' For example, after page 3 of 4 the bar shows 75.
            mobjPrtFP.mcntFPintPbar(0) = CInt(mintPage * 100 / mlstPage.Count)
            mobjPrtFP.cntsubFP_Disp(6)
        End If
    End Sub

    '1 行を列ごとに描く
    Private Sub subPrintRow(ByVal g As Graphics, ByVal rc As RectangleF, ByVal sngY As Single, ByVal sngH As Single, ByVal sngCol() As Single, ByVal blnRight() As Boolean, ByVal strItem() As String)
        For intC As Integer = 0 To strItem.Length - 1
            ' Three points are taken off each cell so adjacent columns do not touch.
            Dim rcf As New RectangleF(rc.Left + rc.Width * sngCol(intC), sngY, rc.Width * (sngCol(intC + 1) - sngCol(intC)) - 3, sngH)
            ' NoWrap with character trimming clips long text to a single line inside its cell.
            Using sf As New StringFormat With {.Alignment = If(blnRight(intC), StringAlignment.Far, StringAlignment.Near), .Trimming = StringTrimming.Character, .FormatFlags = StringFormatFlags.NoWrap}
                g.DrawString(strItem(intC), mfntPrt, Brushes.Black, rcf, sf)
            End Using
        Next
    End Sub

    Private Function fncKubunNM(ByVal intKubn As Integer) As String
        Select Case intKubn
            Case 1 : Return "仕入"
            Case 2 : Return "返品"
            Case 11 : Return "現金仕入"
            Case 12 : Return "現金返品"
            ' Kubun values not listed here are printed as their number.
            Case Else : Return intKubn.ToString
        End Select
    End Function

    Private Function fncDate(ByVal obj As Object) As String
        Dim intDate As Integer = fncInt(obj)
        ' The backslash makes "/" a literal character rather than the culture's date separator, so
        ' 12345678 prints as 1234/56/78 and 0 prints as blank.
        Return If(intDate = 0, "", intDate.ToString("0000\/00\/00"))
    End Function

    'DB の値 (NULL は 0 / 空文字)
    Friend Function fncInt(ByVal obj As Object) As Integer
        Return If(IsDBNull(obj), 0, CInt(obj))
    End Function

    Friend Function fncDec(ByVal obj As Object) As Decimal
        Return If(IsDBNull(obj), 0D, CDec(obj))
    End Function

    Friend Function fncStr(ByVal obj As Object) As String
        Return If(IsDBNull(obj), "", obj.ToString)
    End Function

    ''' <summary>
    ''' 会社・店舗 (画面の店舗) の印刷待ち伝票を印刷済 (DENPR = 0) にする。更新できた時 True。
    ''' </summary>
    Public Function fncUpdatePrintFlg(ByVal objFP As cntFkeyPanel.cntFkeyPanel) As Boolean
        Dim strSQL As String = "UPDATE SITZ SET DENPR = 0 WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND DENPR = 1"
        Dim frm As frmH0322MT = TryCast(objFP.FindForm(), frmH0322MT)

        ' The store comes from the screen's text box. Text that is not a number gives store 0.
        mintPrtTenpo = fncCheck_CInt(frm.txtTenpo.Text)
        Try
            ' The number of rows updated is not checked, so True is returned even when no voucher
            ' was waiting.
            Call New clsSITZ.ClsDBCmd().fncExec(strSQL, "KAISYA", gintIni会社, "TENPO", mintPrtTenpo)
            Return True
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
            Return False
        End Try
    End Function
#End Region

End Module
