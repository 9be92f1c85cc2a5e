Namespace clsSIIRE

    ''' <summary>仕入先マスター(SIIRE)。</summary>
    Public Class mclsSIIRE

        ''' <summary>
        ''' As in the department master, these m-prefixed fields are copied one by one from the row
        ''' rather than through ClsDBCmd.fncFromRow.
        ''' </summary>
        Public Structure Data
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mstrNM As String
            Public mintSOUGAKU As Integer   '1:総額(内税)
            Public mintTAXKUBN As Integer   '1:伝票で消費税計算
            Public mintTAXCOMP As Integer   '消費税端数 0:四捨五入 1:切上げ 2:切捨て
            Public mintHAKUBN As Integer    '0:SP発注 1:EOS発注
            Public mintHAHOU As Integer     '1:Ｆ 2:FAX 3:ｵﾝﾗｲﾝ
            Public mintDKEI_COMP As Integer '原価端数 0:四捨五入 1:切上げ 2:切捨て
            Public mintUKEI_COMP As Integer '売価端数 0:四捨五入 1:切上げ 2:切捨て
        End Structure

        ''' <summary>
        ''' The caller must allocate this array, with element 0 holding the company and supplier
        ''' code, before fnc仕入先_get runs.
        ''' </summary>
        Public mudtSIIRE() As Data

        ''' <summary>mudtSIIRE(0) の会社・仕入先コードで仕入先を読み、mudtSIIRE(0) に入れる。無い時 False。</summary>
        Public Function fnc仕入先_get() As Boolean
            ' The row found is copied into element 0, keeping its key. No row leaves the element
            ' unchanged and returns False. A read error is logged by fncReadRow and also returns
            ' False.
            Return clsSITZ.ClsDBCmd.fncReadRow("select NM, SOUGAKU, TAXKUBN, TAXCOMP, HAKUBN, HAHOU, DKEI_COMP, UKEI_COMP from SIIRE where KAISYA = :KAISYA and CD = :CD",
                Sub(dr)
                    With mudtSIIRE(0)
                        .mstrNM = fncStr(dr("NM"))
                        .mintSOUGAKU = fncInt(dr("SOUGAKU"))
                        .mintTAXKUBN = fncInt(dr("TAXKUBN"))
                        .mintTAXCOMP = fncInt(dr("TAXCOMP"))
                        .mintHAKUBN = fncInt(dr("HAKUBN"))
                        .mintHAHOU = fncInt(dr("HAHOU"))
                        .mintDKEI_COMP = fncInt(dr("DKEI_COMP"))
                        .mintUKEI_COMP = fncInt(dr("UKEI_COMP"))
                    End With
                End Sub, "KAISYA", mudtSIIRE(0).mintKAISYA, "CD", mudtSIIRE(0).mintCD)
        End Function

    End Class

End Namespace
