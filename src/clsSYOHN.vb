Namespace clsSYOHN

    ''' <summary>
    ''' 商品マスター(SYOHN)。店舗 0 は全店共通の商品。gintSyohnTenpoLock が 0 以外の時は店舗 0 を読む。
    ''' </summary>
    Public Class mclsSYOHN

        ''' <summary>
        ''' One SYOHN row plus the effective tax fields. The key fields mintKAISYA, mintTENPO and
        ''' mlngCD are inputs to fnc商品_get and are never written by it.
        ''' </summary>
        Public Structure Data
            Public mintKAISYA As Integer
            Public mintTENPO As Integer
            Public mlngCD As Long
            Public mstrNM As String
            Public mstrHINBAN As String
            Public mintMAKER As Integer
            Public mintBUMON As Integer
            Public mintSIIRE As Integer
            Public mstrCOLOR As String
            Public mstrSSIZE As String
            Public mintCOLONO As Integer
            Public mintSIZENO As Integer
            Public mintKISETU As Integer
            Public mdecTEIKA As Decimal
            Public mdecDKIN As Decimal
            Public mdecDKINS As Decimal
            Public mdecUKIN As Decimal
            Public mdecUKINS As Decimal
            Public mintSIRTAX As Integer
            Public mintURITAX As Integer
            Public mintITAK As Integer
            Public mintSETKUB As Integer
            Public mintGENKA As Integer
            Public mintPRES As Integer
            Public mintHINKUBN1 As Integer
            Public mintKIKAKCD1 As Integer
            Public mintKIKAKCD2 As Integer
            Public mintKIKAKCD3 As Integer
            Public mintKIKAKCD4 As Integer
            Public mintKIKAKCD5 As Integer
            Public mintKIKAKCD6 As Integer
            ''' <summary>
            ''' fncSyohn_Check_NoDelete treats DELDATE = 0 as not deleted, so any nonzero value here
            ''' marks a deleted product.
            ''' </summary>
            Public mintDELDATE As Integer
            '有効税区分・税コード（商品の値、部門から作る時は部門の値）
            Public EffectiveSirTax As Integer
            Public EffectiveUriTax As Integer
            Public EffectiveTaxNo1 As Integer
            Public EffectiveTaxNo2 As Integer
            Public EffectiveTaxNoD As Integer
        End Structure

        ''' <summary>
        ''' fnc商品_get uses only element 0. The caller must allocate the array and set that element's
        ''' key fields first, because the array is Nothing until it is ReDimmed.
        ''' </summary>
        Public mudtSYOHN() As Data
        ''' <summary>
        ''' This key is separate from mudtSYOHN(0) and is used only by fncSyohn_Check_NoDelete.
        ''' </summary>
        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mlngCd As Long

        ''' <summary>
        ''' The select list leaves out the key columns, because they are where-clause inputs and are
        ''' already in the record. TAXNO1, TAXNO2 and TAXNOD have no raw field and go straight into
        ''' the Effective fields.
        ''' </summary>
        Private Const C_SQL As String =
            "select NM, HINBAN, MAKER, BUMON, SIIRE, COLOR, SSIZE, COLONO, SIZENO, KISETU, TEIKA, DKIN, DKINS, UKIN, UKINS," &
            " SIRTAX, URITAX, TAXNO1, TAXNO2, TAXNOD, ITAK, SETKUB, GENKA, PRES, HINKUBN1," &
            " KIKAKCD1, KIKAKCD2, KIKAKCD3, KIKAKCD4, KIKAKCD5, KIKAKCD6, DELDATE" &
            " from SYOHN where KAISYA = :KAISYA and TENPO = :TENPO and CD = :CD"

        ''' <summary>mudtSYOHN(0) の会社・店舗・商品コードで商品を読み、mudtSYOHN(0) に入れる。無い時 False。</summary>
        Public Function fnc商品_get() As Boolean
            ' The parameters follow the callback as name/value pairs. The store passes through
            ' fncSyohnTenpo, so the row read can belong to a different store than
            ' mudtSYOHN(0).mintTENPO, and that field is left unchanged.
            Return clsSITZ.ClsDBCmd.fncReadRow(C_SQL,
                Sub(dr)
                    ' Data is a Structure, so the With block writes into the array element itself.
                    ' Copying the element to a local first would lose every assignment.
                    With mudtSYOHN(0)
                        .mstrNM = fncStr(dr("NM"))
                        .mstrHINBAN = fncStr(dr("HINBAN"))
                        .mintMAKER = fncInt(dr("MAKER"))
                        .mintBUMON = fncInt(dr("BUMON"))
                        .mintSIIRE = fncInt(dr("SIIRE"))
                        .mstrCOLOR = fncStr(dr("COLOR"))
                        .mstrSSIZE = fncStr(dr("SSIZE"))
                        .mintCOLONO = fncInt(dr("COLONO"))
                        .mintSIZENO = fncInt(dr("SIZENO"))
                        .mintKISETU = fncInt(dr("KISETU"))
                        .mdecTEIKA = fncDec(dr("TEIKA"))
                        .mdecDKIN = fncDec(dr("DKIN"))
                        .mdecDKINS = fncDec(dr("DKINS"))
                        .mdecUKIN = fncDec(dr("UKIN"))
                        .mdecUKINS = fncDec(dr("UKINS"))
                        .mintSIRTAX = fncInt(dr("SIRTAX"))
                        .mintURITAX = fncInt(dr("URITAX"))
                        .mintITAK = fncInt(dr("ITAK"))
                        .mintSETKUB = fncInt(dr("SETKUB"))
                        .mintGENKA = fncInt(dr("GENKA"))
                        .mintPRES = fncInt(dr("PRES"))
                        .mintHINKUBN1 = fncInt(dr("HINKUBN1"))
                        .mintKIKAKCD1 = fncInt(dr("KIKAKCD1"))
                        .mintKIKAKCD2 = fncInt(dr("KIKAKCD2"))
                        .mintKIKAKCD3 = fncInt(dr("KIKAKCD3"))
                        .mintKIKAKCD4 = fncInt(dr("KIKAKCD4"))
                        .mintKIKAKCD5 = fncInt(dr("KIKAKCD5"))
                        .mintKIKAKCD6 = fncInt(dr("KIKAKCD6"))
                        .mintDELDATE = fncInt(dr("DELDATE"))
                        .EffectiveTaxNo1 = fncInt(dr("TAXNO1"))
                        .EffectiveTaxNo2 = fncInt(dr("TAXNO2"))
                        .EffectiveTaxNoD = fncInt(dr("TAXNOD"))
                    End With
                End Sub, "KAISYA", mudtSYOHN(0).mintKAISYA, "TENPO", fncSyohnTenpo(mudtSYOHN(0).mintTENPO), "CD", mudtSYOHN(0).mlngCD)
        End Function

        ''' <summary>mintKaisya・mintTenpo・mlngCd の商品が有り、削除されていなければ True。</summary>
        Public Function fncSyohn_Check_NoDelete() As Boolean
            ' Nothing is passed as the callback, so only whether a row exists matters. Because of
            ' the DELDATE = 0 filter, a deleted product returns False just like a missing one.
            Return clsSITZ.ClsDBCmd.fncReadRow("select CD from SYOHN where KAISYA = :KAISYA and TENPO = :TENPO and CD = :CD and DELDATE = 0",
                                               Nothing, "KAISYA", mintKaisya, "TENPO", fncSyohnTenpo(mintTenpo), "CD", mlngCd)
        End Function

    End Class

End Namespace
