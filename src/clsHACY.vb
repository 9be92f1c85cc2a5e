Imports Oracle.DataAccess.Client

Namespace clsHACY

    ''' <summary>
    ''' 発注伝票。HACY = 伝票 (SEQ で一意、KAISYA・S_DATE・TENPO・KUBN・SIIRE・DENP)、HACYM = 明細 (SEQ・GYO)。
    ''' 列名は Data_M のフィールド名から型の接頭辞を除いたもの。
    ''' </summary>
    Public Class ClsHACY

        '伝票キー
        Public Structure Data_Key
            ''' <summary>
            ''' Used as the filter for reads, where fields left at 0 are dropped from the condition.
            ''' After a read it is overwritten from the first row found.
            ''' </summary>
            Public intKAISYA As Integer
            Public intS_DATE As Integer
            Public intTENPO As Integer
            Public intKUBN As Integer
            Public intSIIRE As Integer
            Public intDENP As Integer
        End Structure

        '明細行
        Public Structure Data_M
            ''' <summary>
            ''' ClsDBCmd.fncFromRow fills this from the HACYM columns (M.*). A field whose name has
            ''' no matching column keeps its default.
            ''' </summary>
            Public intGYO As Integer
            Public intMGYO As Integer
            Public lngTANTO As Long
            Public intMAKER As Integer
            Public intBUMON As Integer
            Public lngJAN As Long
            Public strHINBAN As String
            Public intCOLONO As Integer
            Public strCOLONAME As String
            Public intSIZENO As Integer
            Public strSIZENAME As String
            Public intSIZEPAT As Integer
            Public intKISETU As Integer
            Public intTOKUBAI As Integer
            Public intHAHOU As Integer
            Public intITAK As Integer
            Public intTAXKUBN As Integer
            Public intTAXNO As Integer
            Public decTAXRATE As Decimal
            Public intTAXNO_D As Integer
            Public decTAXRATE_D As Decimal
            Public decKOSU As Decimal       '発注数
            Public decDKIN As Decimal
            Public decDKINS As Decimal
            Public decUKIN As Decimal
            Public decUKINS As Decimal
            Public intGENKA As Integer
            Public intPRES As Integer
            Public intLABELNO As Integer
            Public intNDATE As Integer
            Public intNDATE1 As Integer
            Public decSIKOSU As Decimal     '入荷済数
            Public intSIDATE As Integer     '入荷日
            Public intSIDENP As Integer     '仕入伝票番号
            Public intSIENDDATE As Integer  '入荷完了日 (0 = 未完了)
            Public strMEMO1 As String
            Public strMEMO2 As String
        End Structure

        Public mudtKey As Data_Key
        ''' <summary>
        ''' Element 0 is never filled; lines are held from index 1.
        ''' </summary>
        Public mudtM(0) As Data_M
        Public mintM_Read_Max As Integer
        ''' <summary>
        ''' This gives the KAISYA condition instead of mudtKey.intKAISYA, and 0 removes the company
        ''' condition altogether.
        ''' </summary>
        Public mintKaisya As Integer

        ''' <summary>
        ''' mudtKey の発注の行を mudtM(1…mintM_Read_Max) に読む (intGyo > 0 の時はその行だけ、キーの 0 の項目は
        ''' 条件から外す)。キーは最初に読んだ伝票で補う。読めた時 True (0 行でも True)、エラーの時 False。
        ''' </summary>
        Public Function FncHACYU_DATA_Get(ByVal intGyo As Integer) As Boolean
            Dim db As New clsSITZ.ClsDBCmd
            Dim lst As New List(Of Object)
            Dim dtb As DataTable
            Try
                ' Example: mintKaisya 1, only intDENP = 5 set and intGyo 0 give " where H.KAISYA =
                ' :KAISYA and H.DENP = :DENP". The order by keeps each slip's lines together in
                ' line order.
                dtb = db.fncTable("select H.S_DATE, H.TENPO, H.KUBN, H.SIIRE, H.DENP, M.* from HACY H" &
                                  " inner join HACYM M on M.KAISYA = H.KAISYA and M.SEQ = H.SEQ" &
                                  fncKeyWhere(lst, intGyo) &
                                  " order by H.SEQ, M.GYO", lst.ToArray)
                mintM_Read_Max = dtb.Rows.Count
                ' ReDim without Preserve drops the previous lines. With no rows, only the unused
                ' element 0 remains.
                ReDim mudtM(mintM_Read_Max)
                For intI As Integer = 1 To mintM_Read_Max
                    mudtM(intI) = CType(clsSITZ.ClsDBCmd.fncFromRow(New Data_M, dtb.Rows(intI - 1)), Data_M)
                Next
                ' When the filter matches several slips, mudtM holds the lines of all of them in
                ' SEQ order, while mudtKey takes the key of the first.
                If mintM_Read_Max > 0 Then mudtKey = CType(clsSITZ.ClsDBCmd.fncFromRow(mudtKey, dtb.Rows(0)), Data_Key)
                Return True
            Catch ex As Exception
                gobjCommDB.psbログ出力ERR(gstrPGMID, db.mstrSQL, ex)
                ' The count is reset so callers looping from 1 to mintM_Read_Max see no lines.
                mintM_Read_Max = 0
                Return False
            End Try
        End Function

        ''' <summary>mudtKey の発注の行数 (blnFlag は使わない)。エラー -1。</summary>
        Public Function FncHACYU_Check(ByVal blnFlag As Boolean) As Integer
            Dim db As New clsSITZ.ClsDBCmd
            Dim lst As New List(Of Object)
            Try
                ' The join yields one row per line, so this counts detail lines, not slips; a slip
                ' with three lines counts 3.
                Return CInt(db.fncScalar("select COUNT(*) from HACY H inner join HACYM M on M.KAISYA = H.KAISYA and M.SEQ = H.SEQ" &
                                         fncKeyWhere(lst, 0), lst.ToArray))
            Catch ex As Exception
                gobjCommDB.psbログ出力ERR(gstrPGMID, db.mstrSQL, ex)
                Return -1
            End Try
        End Function

        ''' <summary>呼び出し元の SQL (値は SQL の中) を実行して dtb に入れ、行数を返す。エラー -1。</summary>
        Public Function FncSQL_DataTable_EXEC(ByVal strSQL As String, ByVal dtb As DataTable) As Integer
            Try
                ' The SQL runs as given, with no parameters bound.
                Dim dap As New OracleDataAdapter(New OracleCommand(strSQL, gobjCommDB.mcnnMate))
                ' Fill adds to any rows already in dtb, and the count returned includes them.
                dap.Fill(dtb)
                Return dtb.Rows.Count
            Catch ex As Exception
                gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
                Return -1
            End Try
        End Function

        '会社と mudtKey の 0 以外の項目 (と行 intGyo) の条件
        Private Function fncKeyWhere(ByVal lst As List(Of Object), ByVal intGyo As Integer) As String
            With mudtKey
                ' Table aliases are stripped for the bind names, so H.S_DATE binds :S_DATE. M.GYO
                ' is left out when intGyo is 0.
                Return clsSITZ.ClsDBCmd.fncWhere(lst, "H.KAISYA", mintKaisya, "H.S_DATE", .intS_DATE, "H.TENPO", .intTENPO,
                                         "H.KUBN", .intKUBN, "H.SIIRE", .intSIIRE, "H.DENP", .intDENP, "M.GYO", intGyo)
            End With
        End Function

    End Class

End Namespace
