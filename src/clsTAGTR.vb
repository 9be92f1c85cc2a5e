Imports Oracle.DataAccess.Client

Namespace clsTAGTR

    ''' <summary>
    ''' タグ (値札) の記録 TAGTR。DENPNO 33 = 発注伝票の行 (SEQ = 伝票番号)、36 = 仕入伝票の行 (SEQ = 仕入伝票の SEQ)。
    ''' </summary>
    Public Class ClsTAGTR

        ''' <summary>
        ''' One TAGTR row. A single key can match several rows, and each row becomes one element of
        ''' mudtTAGTR.
        ''' </summary>
        Public Structure Data
            Public mintLABELNO As Integer   'タグ番号
            Public mdecKOSU As Decimal      '枚数
            Public mintCM1 As Integer
            Public mintCM2 As Integer
            Public mdecTEIKA As Decimal
            Public mintHDATE As Integer     '発行日 (0 = 未発行)
            Public mstrMEMO1 As String
            Public mstrMEMO2 As String
        End Structure

        'キー
        Public mintKAISYA As Integer
        ''' <summary>
        ''' All ten key fields must be set before FncTAG_Get, because the query compares every one
        ''' of them for equality.
        ''' </summary>
        Public mintDENPNO As Integer
        Public mintS_DATE As Integer
        Public mintTENPO As Integer
        Public mintKUBN As Integer
        Public mintSIIRE As Integer
        Public mintDENP As Integer
        Public mintSEQ As Integer
        Public mintGYO As Integer
        Public mintMGYO As Integer
        '読んだ最初のタグの枚数・発行日
        Public mdecKOSU As Decimal
        ''' <summary>
        ''' These are written only when at least one row is read. When nothing is found or an error
        ''' occurs, they keep their earlier values.
        ''' </summary>
        Public mintHDATE As Integer

        ''' <summary>
        ''' Starts with one element. When the query finds no rows it is not ReDimmed, so it keeps
        ''' whatever it held before.
        ''' </summary>
        Public mudtTAGTR(0) As Data

        ''' <summary>キーのタグを mudtTAGTR(0…) に読む。無い時・エラーの時 False。</summary>
        Public Function FncTAG_Get() As Boolean
            ' db is declared outside Try so that its mstrSQL can be logged in the Catch block.
            Dim db As New clsSITZ.ClsDBCmd
            Dim dtb As DataTable
            Try
                dtb = db.fncTable("select LABELNO, KOSU, CM1, CM2, TEIKA, HDATE, MEMO1, MEMO2 from TAGTR" &
                                  " where KAISYA = :KAISYA and DENPNO = :DENPNO and S_DATE = :S_DATE and TENPO = :TENPO" &
                                  " and KUBN = :KUBN and SIIRE = :SIIRE and DENP = :DENP and SEQ = :SEQ and GYO = :GYO and MGYO = :MGYO",
                                  "KAISYA", mintKAISYA, "DENPNO", mintDENPNO, "S_DATE", mintS_DATE, "TENPO", mintTENPO,
                                  "KUBN", mintKUBN, "SIIRE", mintSIIRE, "DENP", mintDENP, "SEQ", mintSEQ, "GYO", mintGYO, "MGYO", mintMGYO)
                ' Returning here, before the ReDim, leaves the previous results in place.
                If dtb.Rows.Count = 0 Then Return False
                ' ReDim without Preserve throws away the previous rows. For example, three rows
                ' give indices 0 to 2.
                ReDim mudtTAGTR(dtb.Rows.Count - 1)
                For intI As Integer = 0 To dtb.Rows.Count - 1
                    With dtb.Rows(intI)
                        ' CInt or CDec on a null column throws, and the Catch then returns False
                        ' with the array already resized and only partly filled.
                        mudtTAGTR(intI).mintLABELNO = CInt(.Item("LABELNO"))
                        mudtTAGTR(intI).mdecKOSU = CDec(.Item("KOSU"))
                        mudtTAGTR(intI).mintCM1 = CInt(.Item("CM1"))
                        mudtTAGTR(intI).mintCM2 = CInt(.Item("CM2"))
                        mudtTAGTR(intI).mdecTEIKA = CDec(.Item("TEIKA"))
                        mudtTAGTR(intI).mintHDATE = CInt(.Item("HDATE"))
                        ' ToString on a null column gives an empty string, so the memo fields
                        ' never throw.
                        mudtTAGTR(intI).mstrMEMO1 = .Item("MEMO1").ToString
                        mudtTAGTR(intI).mstrMEMO2 = .Item("MEMO2").ToString
                    End With
                Next
                ' The query has no ORDER BY, so the "first" tag is whichever row the database
                ' returns first.
                mdecKOSU = mudtTAGTR(0).mdecKOSU
                mintHDATE = mudtTAGTR(0).mintHDATE
                Return True
            Catch ex As Exception
                gobjCommDB.psbログ出力ERR(gstrPGMID, db.mstrSQL, ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
