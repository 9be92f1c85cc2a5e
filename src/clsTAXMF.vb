Imports Oracle.DataAccess.Client

Namespace clsTAXMF

    ''' <summary>税率（パーセント）。</summary>
    Public Class TaxInfo
        Public RITU As Decimal
    End Class

    ''' <summary>税マスター(TAXMF)。税コードごとに開始日(SDATE)からの税率を持つ。</summary>
    Public Class mclsTAXMF

        ''' <summary>税コードの intDate(yyyyMMdd) 時点の税率。登録が無い時 Nothing。</summary>
        Public Function GetTaxInfo(ByVal intTaxNo As Integer, ByVal intDate As Integer) As TaxInfo
            Dim strSQL As String = "select RITU from TAXMF where TAXNO = :TAXNO and SDATE <= :SDATE order by SDATE desc"
            Dim cmd As New OracleCommand(strSQL, gobjCommDB.mcnnMate)
            Dim dr As OracleDataReader = Nothing
            GetTaxInfo = Nothing
            Try
                cmd.BindByName = True
                cmd.Parameters.Add("TAXNO", intTaxNo)
                cmd.Parameters.Add("SDATE", intDate)
                dr = cmd.ExecuteReader()
                If dr.Read() Then
                    Dim objTax As New TaxInfo
                    objTax.RITU = If(IsDBNull(dr("RITU")), 0D, CDec(dr("RITU")))
                    GetTaxInfo = objTax
                End If
            Catch ex As Exception
                gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
            Finally
                If dr IsNot Nothing Then dr.Close()
                cmd.Dispose()
            End Try
        End Function

    End Class

End Namespace
