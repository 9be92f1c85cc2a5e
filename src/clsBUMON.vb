Namespace clsBUMON

    ''' <summary>部門マスター(BUMON)。</summary>
    Public Class mclsBUMON

        ''' <summary>
        ''' The m-prefixed names don't match ClsDBCmd.fncCol's int/lng/dec/str rule, so fnc部門_get
        ''' fills the fields one by one.
        ''' </summary>
        Public Structure Data
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mstrNM As String
            Public mintSIRTAX As Integer    '仕入税区分 0:外税 1:内税 2:非課税
            Public mintURITAX As Integer    '売上税区分
            Public mintIKUBN As Integer     '1:委託
            ''' <summary>
            ''' Filled from the TAXNO1, TAXNO2 and TAXNOD columns.
            ''' </summary>
            Public EffectiveTaxNo1 As Integer
            Public EffectiveTaxNo2 As Integer
            Public EffectiveTaxNoD As Integer
        End Structure

        ''' <summary>
        ''' The array is not allocated here. The caller must give it at least element 0, with the
        ''' company and department code set, before calling fnc部門_get.
        ''' </summary>
        Public mudtBUMON() As Data

        ''' <summary>mudtBUMON(0) の会社・部門コードで部門を読み、mudtBUMON(0) に入れる。無い時 False。</summary>
        Public Function fnc部門_get() As Boolean
            Return clsSITZ.ClsDBCmd.fncReadRow("select NM, SIRTAX, URITAX, IKUBN, TAXNO1, TAXNO2, TAXNOD from BUMON where KAISYA = :KAISYA and CD = :CD",
                Sub(dr)
                    ' With on the array element writes straight into the stored structure. KAISYA
                    ' and CD are left as given, and when no row is found the element is not
                    ' touched.
                    With mudtBUMON(0)
                        .mstrNM = fncStr(dr("NM"))
                        .mintSIRTAX = fncInt(dr("SIRTAX"))
                        .mintURITAX = fncInt(dr("URITAX"))
                        .mintIKUBN = fncInt(dr("IKUBN"))
                        .EffectiveTaxNo1 = fncInt(dr("TAXNO1"))
                        .EffectiveTaxNo2 = fncInt(dr("TAXNO2"))
                        .EffectiveTaxNoD = fncInt(dr("TAXNOD"))
                    End With
                End Sub, "KAISYA", mudtBUMON(0).mintKAISYA, "CD", mudtBUMON(0).mintCD)
        End Function

    End Class

End Namespace
