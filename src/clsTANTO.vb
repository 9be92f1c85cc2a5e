Imports Oracle.DataAccess.Client

Namespace clsTANTO

    ''' <summary>担当者マスター(TANTO)。パスワード 0 は入力無し。</summary>
    Public Class mclsTANTO

        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mstrTANTO_Name As String = ""
        Public mintPassWord As Integer
        Public mintLevel As Integer

        ''' <summary>mintKAISYA・mlngCD の担当者の名前・パスワード・レベルを読む。無い時 False。</summary>
        Public Function fncTANTO_Check() As Boolean
            Dim strSQL As String = "select NM, PASSWORD, TLEVEL from TANTO where KAISYA = :KAISYA and CD = :CD"
            Dim cmd As New OracleCommand(strSQL, gobjCommDB.mcnnMate)
            Dim dr As OracleDataReader = Nothing
            fncTANTO_Check = False
            Try
                cmd.BindByName = True
                cmd.Parameters.Add("KAISYA", mintKAISYA)
                cmd.Parameters.Add("CD", mlngCD)
                dr = cmd.ExecuteReader()
                If dr.Read() Then
                    mstrTANTO_Name = If(IsDBNull(dr("NM")), "", dr("NM").ToString)
                    mintPassWord = If(IsDBNull(dr("PASSWORD")), 0, CInt(dr("PASSWORD")))
                    mintLevel = If(IsDBNull(dr("TLEVEL")), 0, CInt(dr("TLEVEL")))
                    fncTANTO_Check = True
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
