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
            Return clsSITZ.ClsDBCmd.fncReadRow("select NM, PASSWORD, TLEVEL from TANTO where KAISYA = :KAISYA and CD = :CD",
                Sub(dr)
                    mstrTANTO_Name = If(IsDBNull(dr("NM")), "", dr("NM").ToString)
                    mintPassWord = If(IsDBNull(dr("PASSWORD")), 0, CInt(dr("PASSWORD")))
                    mintLevel = If(IsDBNull(dr("TLEVEL")), 0, CInt(dr("TLEVEL")))
                End Sub, "KAISYA", mintKAISYA, "CD", mlngCD)
        End Function

    End Class

End Namespace
