Imports System.Reflection
Imports Oracle.DataAccess.Client

Namespace clsSITZ

    ''' <summary>
    ''' 仕入伝票。SITZ = 伝票 (キー・合計、1 伝票 1 行、SEQ で一意)、SITZM = 明細 (BGYO = 0 の行、
    ''' セット商品の構成品は BGYO = セット行の GYO)。列名は構造体のフィールド名から型の接頭辞を除いたもの。
    ''' </summary>
    Public Class ClsSITZ

        '伝票キー
        Public Structure Data_Key
            ''' <summary>
            ''' Fields left at 0 are dropped from searches. After FncSITZ_SEQ_Get or
            ''' FncSITZ_DATA_Get the structure is refilled from the SITZ row.
            ''' </summary>
            Public intKAISYA As Integer
            Public intS_DATE As Integer
            Public intTENPO As Integer
            Public intKUBN As Integer       '1, 2, 11, 12
            Public intSIIRE As Integer
            Public intDENP As Integer
            Public intDDATE As Integer
            Public intCYOUAI As Integer
            ''' <summary>
            ''' This identifies the slip for reading, rewriting and deleting. On insert it is taken
            ''' from COUNTER 'SITZ_SEQ'.
            ''' </summary>
            Public intSEQ As Integer
        End Structure

        '明細行
        Public Structure Data_M
            ''' <summary>
            ''' fncInsert writes every field of this structure, so SITZM needs a column for each
            ''' field name without its prefix (intchkDelete → CHKDELETE, lngJan_Old → JAN_OLD).
            ''' </summary>
            Public intGYO As Integer        '行番号 (0 = 未登録の行)
            Public intBGYO As Integer       'セット構成品の時 セット行の GYO
            ''' <summary>
            ''' For component rows in mudtMB this is the mudtM index of the owning set line, and
            ''' that line's written GYO becomes their BGYO.
            ''' </summary>
            Public intLine As Integer       '画面の行
            Public intMKUBN As Integer      '1 = セット商品
            Public lngTANTO As Long
            Public intMAKER As Integer
            Public intBUMON As Integer
            Public lngJAN As Long
            Public strNAME As String
            Public strHINBAN As String
            Public intCOLONO As Integer
            Public strCOLONAME As String
            Public intSIZENO As Integer
            Public strSIZENAME As String
            Public intSIZEPAT As Integer
            Public intKISETU As Integer
            Public strKISETUNM As String
            Public strBUMONNM As String
            Public strHINKUBNNM As String
            Public intHINKUBN1 As Integer
            Public intHINKUBN2 As Integer
            Public intKIKAKCD1 As Integer
            Public intKIKAKCD2 As Integer
            Public intKIKAKCD3 As Integer
            Public intKIKAKCD4 As Integer
            Public intKIKAKCD5 As Integer
            Public intKIKAKCD6 As Integer
            Public intTOKUBAI As Integer
            Public intHAHOU As Integer
            Public intITAK As Integer
            Public intTAXKUBN As Integer
            Public intSIRTAX As Integer
            Public intTAXNO As Integer
            Public decTAXRATE As Decimal
            Public intTAXNO_D As Integer
            Public decTAXRATE_D As Decimal
            Public decKOSU As Decimal
            Public decTEIKA As Decimal
            Public decDKIN As Decimal
            Public decDKINS As Decimal
            Public decDKINN As Decimal
            Public decUKIN As Decimal
            Public decUKINS As Decimal
            Public decUKINN As Decimal
            Public decDKEI As Decimal
            Public decDKEIS As Decimal
            Public decDKEIN As Decimal
            Public decUKEI As Decimal
            Public decUKEIS As Decimal
            Public decUKEIN As Decimal
            Public decKKEI As Decimal
            Public decKKEIS As Decimal
            Public decKKEIN As Decimal
            Public decPKEIN As Decimal
            Public intGENKA As Integer
            Public intPRES As Integer
            Public intNDATE As Integer
            Public intNDATE1 As Integer
            Public intSIENDDATE As Integer
            'タグ
            Public intLABELNO As Integer
            Public decTAGKOSU As Decimal
            Public decTAGTEIKA As Decimal
            Public intCM1 As Integer
            Public intCM2 As Integer
            Public strMEMO1_TAG As String
            Public strMEMO2_TAG As String
            '発注伝票との結び付き (発注の処理日付・店舗・仕入先・伝票番号・行) と発注行へ書く入荷情報
            Public intHSDate As Integer
            Public intHTenpo As Integer
            Public intHSiire As Integer
            Public intHDenp As Integer
            Public intHGyo As Integer
            Public intMGyo As Integer
            Public intHSIDate As Integer
            Public intHSIDenp As Integer
            Public intHSIKosu As Decimal    '入荷済数 (発注行の SIKOSU へ。数量の小数を切り捨てないよう Decimal)
            Public intHSIENDDate As Integer
            '変更前の値・フラグ
            Public lngJan_Old As Long
            Public decZKOSU_Old As Decimal
            Public decZDKEI_Old As Decimal
            Public decZUKEI_Old As Decimal
            Public intZKOSIN As Integer
            Public intALL_DKIN_Chg As Integer
            Public intHINBAN_Flag As Integer
            Public intJAN_Flag As Integer   '2 = 商品マスターを作る
            Public intTAG_Flag As Integer   '2 = タグを書く
            Public intchkDelete As Integer  '1 = 削除行
            Public intERR As Integer
        End Structure

        '伝票合計
        Public Structure Data_T
            ''' <summary>
            ''' Written as the SITZ row together with the key, and read back from it, so each field
            ''' needs a SITZ column of the matching name.
            ''' </summary>
            Public decTKOSU As Decimal
            Public decTDKEI As Decimal
            Public decTDKEIS As Decimal
            Public decTDKEIN As Decimal
            Public decTUKEI As Decimal
            Public decTUKEIS As Decimal
            Public decTUKEIN As Decimal
            Public decTKKEI As Decimal
            Public decTKKEIS As Decimal
            Public decTKKEIN As Decimal
            Public decTPKEIN As Decimal
            Public decTAXKIN As Decimal
            Public decTAXKKIN As Decimal
            Public decSORYO As Decimal
            Public decNEBIKI As Decimal
            Public decSKEI As Decimal
            Public decTESURYO As Decimal
            Public decSZEI_TAISYO_D As Decimal
            Public decSZEI_TAISYO_U As Decimal
            Public decSZEI_TAISYO_K As Decimal
            Public decUZEI_TAISYO_D As Decimal
            Public decUZEI_TAISYO_U As Decimal
            Public decHZEI_TAISYO_D As Decimal
            Public decHZEI_TAISYO_U As Decimal
            Public lngTEGATA As Long
            Public intTEDATE As Integer
            Public lngZAN As Long
            Public intDENPR As Integer      '1 = 印刷待ち
            Public intITAK As Integer
            ''' <summary>
            ''' Replaced by mlngTANTO at write time when that is not 0.
            ''' </summary>
            Public lngTANTO As Long
            Public strMEMO As String
        End Structure

        Public mudtKey As Data_Key
        ''' <summary>
        ''' Index 0 is unused in both arrays. mudtM holds the slip lines, and mudtMB the components
        ''' of set lines.
        ''' </summary>
        Public mudtM(0) As Data_M
        Public mudtMB(0) As Data_M
        Public mudtT As Data_T
        Public mintKaisya As Integer
        ''' <summary>
        ''' The number of lines loaded by FncSITZ_DATA_Get.
        ''' </summary>
        Public mintM_Read_Max As Integer
        Public mintM_udt_Max As Integer
        Public mintMB_udt_Max As Integer
        ''' <summary>
        ''' Stored on the SITZ row as TNMTNO; mstrPGMID is stored as PGMID, with Nothing written as
        ''' "".
        ''' </summary>
        Public mintTNMTNO As Integer
        Public mlngTANTO As Long
        Public mstrPGMID As String = ""

        ''' <summary>
        ''' Every TAGTR insert and delete is limited to this value, so tags with another DENPNO are
        ''' never touched.
        ''' </summary>
        Private Const C_DENPNO As Integer = 36     'タグの伝票種別 (仕入)

#Region " 検索 "
        ''' <summary>mudtKey の伝票の数 (SEQ は見ない。0 の項目は条件から外す)。エラー -1。</summary>
        Public Function FncSITZ_Check_SEQ() As Integer
            Dim db As New ClsDBCmd
            Dim lst As New List(Of Object)
            Try
                ' Returns -1 on error, so callers can tell an error from 0 slips found.
                Return CInt(db.fncScalar("select COUNT(*) from SITZ" & fncKeyWhere(lst), lst.ToArray))
            Catch ex As Exception
                gobjCommDB.psbログ出力ERR(gstrPGMID, db.mstrSQL, ex)
                Return -1
            End Try
        End Function

        ''' <summary>mudtKey に合う伝票が 1 件の時、その SEQ とキーを mudtKey に入れて True。</summary>
        Public Function FncSITZ_SEQ_Get() As Boolean
            Dim db As New ClsDBCmd
            Dim lst As New List(Of Object)
            Dim dtb As DataTable
            Try
                ' With every key field at 0, only the company condition remains and the query
                ' lists all of the company's slips.
                dtb = db.fncTable("select KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, DDATE, CYOUAI, SEQ from SITZ" &
                                  fncKeyWhere(lst) & " order by SEQ", lst.ToArray)
                ' Zero or several matches return False and leave mudtKey unchanged. For example,
                ' the same DENP on two dates with intS_DATE 0 matches two rows.
                If dtb.Rows.Count <> 1 Then Return False
                ' The boxed copy of mudtKey gets every selected column, SEQ included, and is
                ' assigned back.
                mudtKey = CType(ClsDBCmd.fncFromRow(mudtKey, dtb.Rows(0)), Data_Key)
                Return True
            Catch ex As Exception
                gobjCommDB.psbログ出力ERR(gstrPGMID, db.mstrSQL, ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' mudtKey.intSEQ の伝票を読む: mudtKey・合計 mudtT・明細 mudtM(1…mintM_Read_Max) (構成品の行は除く)。
        ''' </summary>
        Public Function FncSITZ_DATA_Get() As Boolean
            Dim db As New ClsDBCmd
            Dim dtb As DataTable
            Try
                dtb = db.fncTable("select * from SITZ where KAISYA = :KAISYA and SEQ = :SEQ",
                                  "KAISYA", mintKaisya, "SEQ", mudtKey.intSEQ)
                ' When no slip has this SEQ, the method returns False and leaves mudtKey, mudtT
                ' and mudtM as they were.
                If dtb.Rows.Count = 0 Then Return False
                ' Key and totals come from the same row. Starting from New structures clears any
                ' field whose column is missing.
                mudtKey = CType(ClsDBCmd.fncFromRow(New Data_Key, dtb.Rows(0)), Data_Key)
                mudtT = CType(ClsDBCmd.fncFromRow(New Data_T, dtb.Rows(0)), Data_T)

                ' BGYO = 0 leaves out component rows; mudtMB is not reloaded here.
                dtb = db.fncTable("select * from SITZM where KAISYA = :KAISYA and SEQ = :SEQ and BGYO = 0 order by GYO",
                                  "KAISYA", mintKaisya, "SEQ", mudtKey.intSEQ)
                mintM_Read_Max = dtb.Rows.Count
                ' ReDim without Preserve drops the previous lines.
                ReDim mudtM(mintM_Read_Max)
                For intI As Integer = 1 To mintM_Read_Max
                    mudtM(intI) = CType(ClsDBCmd.fncFromRow(New Data_M, dtb.Rows(intI - 1)), Data_M)
                Next
                Return True
            Catch ex As Exception
                gobjCommDB.psbログ出力ERR(gstrPGMID, db.mstrSQL, ex)
                Return False
            End Try
        End Function

        '会社と mudtKey の 0 以外の項目 (SEQ・CYOUAI 以外) の条件
        Private Function fncKeyWhere(ByVal lst As List(Of Object)) As String
            With mudtKey
                ' Column names carry no alias, so each bind name equals its column.
                Return ClsDBCmd.fncWhere(lst, "KAISYA", mintKaisya, "S_DATE", .intS_DATE, "TENPO", .intTENPO,
                                         "KUBN", .intKUBN, "SIIRE", .intSIIRE, "DDATE", .intDDATE, "DENP", .intDENP)
            End With
        End Function
#End Region

#Region " 登録・変更・削除 "
        ''' <summary>
        ''' 新しい伝票 (SEQ は COUNTER 'SITZ_SEQ') と削除されていない明細 (1 から番号付け)・構成品を書き、
        ''' 新しい商品・タグ・発注行の入荷情報も書く。1 つのトランザクション、失敗時は戻して False。
        ''' </summary>
        Public Function FncSITZ_Insert_Syori() As Boolean
            Return fnc書込(False)
        End Function

        ''' <summary>
        ''' mudtKey.intSEQ の伝票を書き直す: 削除行は消し、新しい行 (intGYO = 0) は最大の行番号の次から番号付け。
        ''' 削除行の発注行には数量を戻す。
        ''' </summary>
        Public Function FncSITZ_Update_Syori() As Boolean
            Return fnc書込(True)
        End Function

        ''' <summary>mudtKey.intSEQ の伝票・明細・タグを消し、発注行に数量を戻す。</summary>
        Public Function FncSITZ_Delete_Syori() As Boolean
            ' The transaction is begun before Try, so a failure here reaches the caller as an
            ' exception.
            Dim trn As OracleTransaction = gobjCommDB.mcnnMate.BeginTransaction()
            Dim db As New ClsDBCmd(trn)
            Try
                mudtKey.intKAISYA = mintKaisya
                ' Quantities are given back to the order lines before the rows holding them are
                ' deleted.
                For Each row As DataRow In fnc登録済明細(db).Rows
                    sub発注数量戻し(db, row)
                Next
                ' This removes every tag of the slip, issued or not.
                db.fncExec("delete from TAGTR where KAISYA = :KAISYA and DENPNO = :DENPNO and SEQ = :SEQ",
                           "KAISYA", mintKaisya, "DENPNO", C_DENPNO, "SEQ", mudtKey.intSEQ)
                ' This throws when the SITZ row is already gone, so the rollback leaves everything
                ' as it was and False is returned.
                sub伝票削除(db)
                trn.Commit()
                Return True
            Catch ex As Exception
                gobjCommDB.psbログ出力ERR(gstrPGMID, db.mstrSQL, ex)
                trn.Rollback()
                Return False
            End Try
        End Function

        '登録 (blnUpdate = False) と変更 (True) の共通部分
        Private Function fnc書込(ByVal blnUpdate As Boolean) As Boolean
            ' Lines past the end of the array are never read, whatever the caller's count.
            Dim intMax As Integer = Math.Min(mintM_udt_Max, mudtM.Length - 1)
            ' Indexed like mudtM: intGyo(i) is the GYO written for mudtM(i). It is used later for
            ' the components' BGYO and copied back after the commit.
            Dim intGyo(intMax) As Integer       '書いた行番号 (削除行 0)
            ' The last GYO handed out. It stays 0 for a new slip, so its lines are numbered 1, 2,
            ' 3 and so on.
            Dim intNext As Integer = 0
            Dim dtbOld As DataTable = Nothing
            ' A copy, so the mlngTANTO override changes only what is written, not mudtT.
            Dim udtT As Data_T = mudtT
            Dim udtM As Data_M
            ' For each owning set line (BGYO), the number of components written so far.
            Dim dicCnt As New Dictionary(Of Integer, Integer)
            Dim intP As Integer
            Dim intTenpoS As Integer = fncSyohnTenpo(mudtKey.intTENPO)     '商品マスターの店舗
            ' db is bound to this transaction, so every statement below, the counter included,
            ' commits or rolls back together.
            Dim trn As OracleTransaction = gobjCommDB.mcnnMate.BeginTransaction()
            Dim db As New ClsDBCmd(trn)

            Try
                mudtKey.intKAISYA = mintKaisya
                If mlngTANTO <> 0 Then udtT.lngTANTO = mlngTANTO

                If blnUpdate Then
                    '変更: 登録済の行 (発注数量を戻すため) を読み、伝票・明細を消してから書き直す
                    dtbOld = fnc登録済明細(db)
                    For Each row As DataRow In dtbOld.Rows
                        intNext = Math.Max(intNext, CInt(row("GYO")))
                    Next
                    For intI As Integer = 1 To intMax
                        intNext = Math.Max(intNext, mudtM(intI).intGYO)
                    Next
                    ' The slip is deleted and inserted again under the same SEQ. When it no longer
                    ' exists, the exception rolls everything back.
                    sub伝票削除(db)
                Else
                    ' The counter increment is part of the transaction, so a failed write undoes
                    ' it.
                    mudtKey.intSEQ = CInt(db.fncCounter(mintKaisya, "SITZ_SEQ"))
                End If

                '伝票
                With mudtKey
                    ' All Data_T fields plus these key pairs are written as one SITZ row. The
                    ' names passed here must not repeat a Data_T column.
                    db.fncInsert("SITZ", udtT, "SEQ", .intSEQ, "KAISYA", mintKaisya, "S_DATE", .intS_DATE, "TENPO", .intTENPO,
                                 "KUBN", .intKUBN, "SIIRE", .intSIIRE, "DENP", .intDENP, "DDATE", .intDDATE, "CYOUAI", .intCYOUAI,
                                 "TNMTNO", mintTNMTNO, "PGMID", If(mstrPGMID, ""))
                End With

                '明細
                For intI As Integer = 1 To intMax
                    udtM = mudtM(intI)
                    ' Deleted lines are not written. In an update, a stored line (GYO > 0) gives
                    ' back its quantity and loses all its tags, issued ones included. A deleted
                    ' line that was never stored is just skipped.
                    If udtM.intchkDelete = 1 Then
                        If blnUpdate AndAlso udtM.intGYO > 0 Then
                            '削除行: 発注数量を戻し、タグを消す
                            For Each row As DataRow In dtbOld.Select("GYO = " & udtM.intGYO.ToString)
                                sub発注数量戻し(db, row)
                            Next
                            subタグ削除(db, udtM.intGYO, False)
                        End If
                        Continue For
                    End If

                    ' Stored lines keep their GYO; new lines continue after intNext.
                    If blnUpdate AndAlso udtM.intGYO > 0 Then
                        intGyo(intI) = udtM.intGYO
                    Else
                        intNext += 1
                        intGyo(intI) = intNext
                    End If
                    udtM.intGYO = intGyo(intI)
                    ' Set to 0 because this is a main line; components written later point back to
                    ' it through BGYO.
                    udtM.intBGYO = 0
                    ' Every Data_M field is inserted, including work flags such as intJAN_Flag and
                    ' intchkDelete, with the slip's KAISYA and SEQ.
                    db.fncInsert("SITZM", udtM, "KAISYA", mintKaisya, "SEQ", mudtKey.intSEQ)

                    If udtM.intJAN_Flag = 2 Then sub商品作成(db, udtM, intTenpoS)

                    'タグ (変更時は未発行のタグ、書き直す行は全部を消してから)
                    If blnUpdate Then subタグ削除(db, udtM.intGYO, udtM.intTAG_Flag <> 2)
                    If udtM.intTAG_Flag = 2 Then
                        With mudtKey
                            ' KUBN is written as 1, and MGYO and HDATE as 0, which marks the tag
                            ' unissued. TEIKA falls back to the line's TEIKA when the tag price is
                            ' 0.
                            db.fncExec("insert into TAGTR (DENPNO, KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, SEQ, GYO, MGYO, HDATE," &
                                       " LABELNO, KOSU, CM1, CM2, TEIKA, MEMO1, MEMO2) values (:DENPNO, :KAISYA, :S_DATE, :TENPO, 1," &
                                       " :SIIRE, :DENP, :SEQ, :GYO, 0, 0, :LABELNO, :KOSU, :CM1, :CM2, :TEIKA, :MEMO1, :MEMO2)",
                                       "DENPNO", C_DENPNO, "KAISYA", mintKaisya, "S_DATE", .intS_DATE, "TENPO", .intTENPO,
                                       "SIIRE", .intSIIRE, "DENP", .intDENP, "SEQ", .intSEQ, "GYO", udtM.intGYO,
                                       "LABELNO", udtM.intLABELNO, "KOSU", udtM.decTAGKOSU, "CM1", udtM.intCM1, "CM2", udtM.intCM2,
                                       "TEIKA", If(udtM.decTAGTEIKA <> 0, udtM.decTAGTEIKA, udtM.decTEIKA),
                                       "MEMO1", udtM.strMEMO1_TAG, "MEMO2", udtM.strMEMO2_TAG)
                        End With
                    End If

                    '発注行の入荷数・入荷完了日 (登録時は入荷日・仕入伝票番号も)
                    If udtM.intHDenp > 0 AndAlso udtM.intHGyo > 0 Then
                        ' SIKOSU and SIENDDATE are set to the values the caller worked out, not
                        ' added to. In an update, SIDATE and SIDENP are not in the SQL, and subSet
                        ' then skips binding their values.
                        db.fncExec("update HACYM set SIKOSU = :SIKOSU, SIENDDATE = :SIENDDATE" &
                                   If(blnUpdate, "", ", SIDATE = :SIDATE, SIDENP = :SIDENP") & fnc発注行Where(),
                                   "SIKOSU", udtM.intHSIKosu, "SIENDDATE", udtM.intHSIENDDate, "SIDATE", udtM.intHSIDate,
                                   "SIDENP", udtM.intHSIDenp, "KAISYA", mintKaisya, "GYO", udtM.intHGyo, "S_DATE", udtM.intHSDate,
                                   "TENPO", udtM.intHTenpo, "SIIRE", udtM.intHSiire, "DENP", udtM.intHDenp)
                    End If
                Next

                'セット商品の構成品 (BGYO = セット行の GYO、GYO = セット行の中の 1 からの番号)
                For intI As Integer = 1 To Math.Min(mintMB_udt_Max, mudtMB.Length - 1)
                    ' Components are written after all main lines, so intGyo already holds each
                    ' parent's GYO.
                    udtM = mudtMB(intI)
                    intP = udtM.intLine
                    ' When intLine points at no written line (out of range, or the parent was
                    ' deleted), the component keeps the BGYO it came with.
                    If intP >= 1 AndAlso intP <= intMax AndAlso intGyo(intP) > 0 Then udtM.intBGYO = intGyo(intP)
                    If Not dicCnt.ContainsKey(udtM.intBGYO) Then dicCnt(udtM.intBGYO) = 0
                    dicCnt(udtM.intBGYO) += 1
                    udtM.intGYO = dicCnt(udtM.intBGYO)
                    ' With BGYO set, these rows are skipped by FncSITZ_DATA_Get and fnc登録済明細.
                    db.fncInsert("SITZM", udtM, "KAISYA", mintKaisya, "SEQ", mudtKey.intSEQ)
                Next

                trn.Commit()
            Catch ex As Exception
                ' mstrSQL holds the last statement sent, which is the one that failed.
                gobjCommDB.psbログ出力ERR(gstrPGMID, db.mstrSQL, ex)
                trn.Rollback()
                ' On failure mudtM is left unchanged, because the GYO copy below is skipped.
                Return False
            End Try

            '書いた行番号を明細へ
            For intI As Integer = 1 To intMax
                ' This runs only after the commit. New lines then carry their GYO into the next
                ' update and are treated as stored; deleted lines keep the GYO they had.
                If intGyo(intI) > 0 Then mudtM(intI).intGYO = intGyo(intI)
            Next
            Return True
        End Function

        'mudtKey.intSEQ の明細と伝票を消す (伝票が無ければ例外)
        Private Sub sub伝票削除(ByVal db As ClsDBCmd)
            ' There is no BGYO condition, so components are deleted too.
            db.fncExec("delete from SITZM where KAISYA = :KAISYA and SEQ = :SEQ", "KAISYA", mintKaisya, "SEQ", mudtKey.intSEQ)
            ' A missing slip throws, which makes the caller roll back.
            If db.fncExec("delete from SITZ where KAISYA = :KAISYA and SEQ = :SEQ", "KAISYA", mintKaisya, "SEQ", mudtKey.intSEQ) = 0 Then
                Throw New ApplicationException("伝票がありません SEQ=" & mudtKey.intSEQ.ToString)
            End If
        End Sub

        '登録済の明細行 (構成品を除く) の行番号・数量・発注の結び付き
        Private Function fnc登録済明細(ByVal db As ClsDBCmd) As DataTable
            ' Only the columns needed for giving quantities back and for numbering are read; BGYO
            ' = 0 leaves out components.
            Return db.fncTable("select GYO, KOSU, HSDATE, HTENPO, HSIIRE, HDENP, HGYO from SITZM" &
                               " where KAISYA = :KAISYA and SEQ = :SEQ and BGYO = 0", "KAISYA", mintKaisya, "SEQ", mudtKey.intSEQ)
        End Function

        '登録済の行の数量を発注行の入荷数から引き、入荷完了でなくなれば完了日を消す
        Private Sub sub発注数量戻し(ByVal db As ClsDBCmd, ByVal row As DataRow)
            ' Lines without an order link are skipped.
            If CInt(row("HDENP")) <= 0 OrElse CInt(row("HGYO")) <= 0 Then Exit Sub
            ' Both SET expressions see SIKOSU as it was before the update. With KOSU 10, SIKOSU 10
            ' and 4 given back, 6 < 10, so SIENDDATE becomes 0 and SIKOSU becomes 6.
            db.fncExec("update HACYM set SIENDDATE = case when SIKOSU - :MKOSU < KOSU then 0 else SIENDDATE end," &
                       " SIKOSU = SIKOSU - :MKOSU" & fnc発注行Where(),
                       "MKOSU", CDec(row("KOSU")), "KAISYA", mintKaisya, "GYO", row("HGYO"), "S_DATE", row("HSDATE"),
                       "TENPO", row("HTENPO"), "SIIRE", row("HSIIRE"), "DENP", row("HDENP"))
        End Sub

        '発注行 (:KAISYA, :S_DATE, :TENPO, :SIIRE, :DENP の発注 (区分 1) の行 :GYO) の条件
        Private Function fnc発注行Where() As String
            ' Only orders with KUBN = 1 match. The HACYM line is picked by GYO within the HACY
            ' slip found by date, shop, supplier and slip number.
            Return " where KAISYA = :KAISYA and GYO = :GYO and SEQ in (select SEQ from HACY where KAISYA = :KAISYA" &
                   " and S_DATE = :S_DATE and TENPO = :TENPO and KUBN = 1 and SIIRE = :SIIRE and DENP = :DENP)"
        End Function

        '行 intGyo のタグを消す (blnMiHakko = True の時は未発行 (HDATE = 0) のタグだけ)
        Private Sub subタグ削除(ByVal db As ClsDBCmd, ByVal intGyo As Integer, ByVal blnMiHakko As Boolean)
            ' blnMiHakko = False removes issued tags too.
            db.fncExec("delete from TAGTR where KAISYA = :KAISYA and DENPNO = :DENPNO and SEQ = :SEQ and GYO = :GYO" &
                       If(blnMiHakko, " and HDATE = 0", ""),
                       "KAISYA", mintKaisya, "DENPNO", C_DENPNO, "SEQ", mudtKey.intSEQ, "GYO", intGyo)
        End Sub

        '付番した商品コードの商品マスターを作る (同じコードが有れば置き換える)
        Private Sub sub商品作成(ByVal db As ClsDBCmd, ByVal udtM As Data_M, ByVal intTenpo As Integer)
            ' Deleting first makes the insert replace any existing product with the same code.
            db.fncExec("delete from SYOHN where KAISYA = :KAISYA and TENPO = :TENPO and CD = :CD",
                       "KAISYA", mintKaisya, "TENPO", intTenpo, "CD", udtM.lngJAN)
            With udtM
                ' TAXNO1 and TAXNO2 both take intTAXNO, URITAX takes intTAXKUBN, SETKUB takes
                ' intMKUBN, and SETDATE takes today's date as yyyyMMdd.
                db.fncInsertPrm("SYOHN", "KAISYA", mintKaisya, "TENPO", intTenpo, "CD", .lngJAN, "NM", .strNAME,
                                "HINBAN", .strHINBAN, "MAKER", .intMAKER, "BUMON", .intBUMON, "SIIRE", mudtKey.intSIIRE,
                                "COLOR", .strCOLONAME, "SSIZE", .strSIZENAME, "COLONO", .intCOLONO, "SIZENO", .intSIZENO,
                                "KISETU", .intKISETU, "TEIKA", .decTEIKA, "DKIN", .decDKIN, "DKINS", .decDKINS, "UKIN", .decUKIN,
                                "UKINS", .decUKINS, "SIRTAX", .intSIRTAX, "URITAX", .intTAXKUBN, "TAXNO1", .intTAXNO,
                                "TAXNO2", .intTAXNO, "TAXNOD", .intTAXNO_D, "ITAK", .intITAK, "SETKUB", .intMKUBN,
                                "GENKA", .intGENKA, "PRES", .intPRES, "HINKUBN1", .intHINKUBN1, "KIKAKCD1", .intKIKAKCD1,
                                "KIKAKCD2", .intKIKAKCD2, "KIKAKCD3", .intKIKAKCD3, "KIKAKCD4", .intKIKAKCD4,
                                "KIKAKCD5", .intKIKAKCD5, "KIKAKCD6", .intKIKAKCD6, "DELDATE", 0,
                                "SETDATE", CInt(Format(Now, "yyyyMMdd")))
            End With
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' SQL 実行の共通部品 (伝票・マスターのクラス、modH0322MT_ACCESS)。1 つの OracleCommand を使い回し、値は :名前 で結び付ける。
    ''' 構造体のフィールドは、名前から型の接頭辞 (int/lng/dec/str) を除いた大文字の列に対応させる。
    ''' </summary>
    Friend Class ClsDBCmd
        ''' <summary>
        ''' The command is reused for every statement. subSet clears its parameters each time, so
        ''' values never carry over from one statement to the next.
        ''' </summary>
        Public mcmd As OracleCommand
        Public mstrSQL As String = ""   '最後の SQL (ログ用)

        ''' <summary>
        ''' Without trn, statements run outside any transaction; with it, the command joins the
        ''' caller's transaction.
        ''' </summary>
        Public Sub New(Optional ByVal trn As OracleTransaction = Nothing)
            mcmd = New OracleCommand("", gobjCommDB.mcnnMate)
            mcmd.BindByName = True
            If trn IsNot Nothing Then mcmd.Transaction = trn
        End Sub

        'SQL と 名前・値の組 を命令に設定する (Nothing は空文字。SQL に無い名前は結び付けない)
        Private Sub subSet(ByVal strSQL As String, ByVal objPrm() As Object)
            mstrSQL = strSQL
            mcmd.CommandText = strSQL
            mcmd.Parameters.Clear()
            ' Pairs are read two at a time, and an odd trailing element is ignored.
            For intI As Integer = 0 To objPrm.Length - 2 Step 2
                ' Callers may pass pairs the SQL doesn't use. "\b" keeps a name from matching a
                ' longer one, so a SQL with only ":DKINS" does not bind "DKIN".
                If System.Text.RegularExpressions.Regex.IsMatch(strSQL, ":" & CStr(objPrm(intI)) & "\b") Then
                    mcmd.Parameters.Add(CStr(objPrm(intI)), If(objPrm(intI + 1), ""))
                End If
            Next
        End Sub

        Public Function fncExec(ByVal strSQL As String, ByVal ParamArray objPrm() As Object) As Integer
            subSet(strSQL, objPrm)
            Return mcmd.ExecuteNonQuery()
        End Function

        Public Function fncScalar(ByVal strSQL As String, ByVal ParamArray objPrm() As Object) As Object
            subSet(strSQL, objPrm)
            Return mcmd.ExecuteScalar()
        End Function

        Public Function fncTable(ByVal strSQL As String, ByVal ParamArray objPrm() As Object) As DataTable
            Dim dtb As New DataTable
            subSet(strSQL, objPrm)
            Dim dap As New OracleDataAdapter(mcmd)
            ' The adapter fills a fresh table with the query's rows.
            dap.Fill(dtb)
            Return dtb
        End Function

        ''' <summary>
        ''' SELECT の最初の行を subRead (Nothing 可) に渡し、行が有れば True。
        ''' 読めない・subRead が失敗した時はログを出して False。
        ''' </summary>
        Public Shared Function fncReadRow(ByVal strSQL As String, ByVal subRead As Action(Of DataRow), ByVal ParamArray objPrm() As Object) As Boolean
            Try
                ' Uses its own command, with no transaction.
                Dim dtb As DataTable = New ClsDBCmd().fncTable(strSQL, objPrm)
                If dtb.Rows.Count = 0 Then Return False
                ' Only the first row is handed to subRead; further rows are ignored.
                If subRead IsNot Nothing Then subRead(dtb.Rows(0))
                Return True
            Catch ex As Exception
                gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
                Return False
            End Try
        End Function

        'COUNTER の番号 strKey を 1 進めて返す (無ければ 1 で作る)
        Public Function fncCounter(ByVal intKaisya As Integer, ByVal strKey As String) As Long
            ' Example: with no row for the key yet, the update changes 0 rows, the insert makes
            ' CNTNO 1, and 1 is returned. Otherwise 41 becomes 42, with no wrap as in
            ' pfcGetSirtzSEQ_999.
            If fncExec("update COUNTER set CNTNO = CNTNO + 1 where KAISYA = :KAISYA and CNTKEY = :CNTKEY", "KAISYA", intKaisya, "CNTKEY", strKey) = 0 Then
                fncExec("insert into COUNTER (KAISYA, CNTKEY, CNTNO) values (:KAISYA, :CNTKEY, 1)", "KAISYA", intKaisya, "CNTKEY", strKey)
            End If
            Return CLng(fncScalar("select CNTNO from COUNTER where KAISYA = :KAISYA and CNTKEY = :CNTKEY", "KAISYA", intKaisya, "CNTKEY", strKey))
        End Function

        '名前・値の組から INSERT を作って実行する
        Public Function fncInsertPrm(ByVal strTable As String, ByVal ParamArray objPrm() As Object) As Integer
            Dim lstCol As New List(Of String)
            ' Each name serves as both the column and the bind name: ("T", "A", 1, "B", 2) gives
            ' "insert into T (A, B) values (:A, :B)".
            For intI As Integer = 0 To objPrm.Length - 2 Step 2
                lstCol.Add(CStr(objPrm(intI)))
            Next
            Return fncExec("insert into " & strTable & " (" & String.Join(", ", lstCol) & ") values (:" &
                           String.Join(", :", lstCol) & ")", objPrm)
        End Function

        '構造体 udt の全フィールドと 名前・値の組 objPrm で INSERT する
        Public Function fncInsert(ByVal strTable As String, ByVal udt As ValueType, ByVal ParamArray objPrm() As Object) As Integer
            ' Caller pairs come first, then one pair per public field. Columns and values are
            ' built together, so field order doesn't matter.
            Dim lst As New List(Of Object)(objPrm)
            For Each fi As FieldInfo In udt.GetType.GetFields()
                lst.Add(fncCol(fi.Name))
                lst.Add(fi.GetValue(udt))
            Next
            Return fncInsertPrm(strTable, lst.ToArray)
        End Function

        'フィールド名 → 列名 (intHSIKosu → HSIKOSU)
        Public Shared Function fncCol(ByVal strField As String) As String
            ' Only a lowercase prefix at the very start is removed: lngJan_Old gives JAN_OLD,
            ' while mstrNM stays MSTRNM.
            Return System.Text.RegularExpressions.Regex.Replace(strField, "^(int|lng|dec|str)", "").ToUpperInvariant
        End Function

        '行 row の列の値を構造体 udt の同名フィールドへ入れて返す (列の無いフィールドはそのまま、NULL は 0 / 空文字)
        Public Shared Function fncFromRow(ByVal udt As ValueType, ByVal row As DataRow) As ValueType
            ' udt arrives boxed, so SetValue changes that boxed copy, which is what is returned.
            ' Callers must assign the result back, because their own variable is unchanged.
            Dim strCol As String
            Dim objVal As Object
            For Each fi As FieldInfo In udt.GetType.GetFields()
                strCol = fncCol(fi.Name)
                ' A field without a column keeps the value the structure came in with.
                If row.Table.Columns.Contains(strCol) Then
                    objVal = row(strCol)
                    ' NULL becomes "" for strings and 0 otherwise. The Integer 0 is then converted
                    ' to the field's Long or Decimal type.
                    If IsDBNull(objVal) Then objVal = If(fi.FieldType Is GetType(String), "", CObj(0))
                    fi.SetValue(udt, Convert.ChangeType(objVal, fi.FieldType))
                End If
            Next
            Return udt
        End Function

        ''' <summary>
        ''' 列名・値の組 objKey の内 値が 0 でない項目の条件 " where A.X = :X and …" を作り、名前・値の組を lst に加える
        ''' (列名 "A.X" の結び付け名は X)。
        ''' </summary>
        Public Shared Function fncWhere(ByVal lst As List(Of Object), ByVal ParamArray objKey() As Object) As String
            Dim strW As String = ""
            Dim strName As String
            For intI As Integer = 0 To objKey.Length - 2 Step 2
                ' Example: ("H.KAISYA", 1, "H.DENP", 0, "M.GYO", 3) gives " where H.KAISYA =
                ' :KAISYA and M.GYO = :GYO" and adds "KAISYA", 1, "GYO", 3 to lst. All zeros give
                ' "" and no WHERE at all.
                If CLng(objKey(intI + 1)) <> 0 Then
                    ' When the name has no dot, IndexOf returns -1, so the whole name is used.
                    strName = CStr(objKey(intI)).Substring(CStr(objKey(intI)).IndexOf("."c) + 1)
                    strW &= If(strW = "", " where ", " and ") & CStr(objKey(intI)) & " = :" & strName
                    lst.Add(strName)
                    lst.Add(objKey(intI + 1))
                End If
            Next
            Return strW
        End Function
    End Class

End Namespace
