Namespace clsTAXMF

    ''' <summary>税率（パーセント）。</summary>
    Public Class TaxInfo
        Public RITU As Decimal
    End Class

    ''' <summary>税マスター(TAXMF)。税コードごとに開始日(SDATE)からの税率を持つ。</summary>
    Public Class mclsTAXMF

        ''' <summary>税コードの intDate(yyyyMMdd) 時点の税率。登録が無い時 Nothing。</summary>
        Public Function GetTaxInfo(ByVal intTaxNo As Integer, ByVal intDate As Integer) As TaxInfo
            Dim objTax As TaxInfo = Nothing
            ' Descending SDATE puts the latest rate that started on or before intDate first. For
            ' example, with rows at 20140401 and 20191001 and intDate 20200101, the 20191001 row
            ' comes first. objTax is set only inside the callback, so it stays Nothing when no row
            ' is read.
            clsSITZ.ClsDBCmd.fncReadRow("select RITU from TAXMF where TAXNO = :TAXNO and SDATE <= :SDATE order by SDATE desc",
                Sub(dr) objTax = New TaxInfo With {.RITU = fncDec(dr("RITU"))},
                "TAXNO", intTaxNo, "SDATE", intDate)
            Return objTax
        End Function

    End Class

End Namespace
