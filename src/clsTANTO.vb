Namespace clsTANTO

    ''' <summary>担当者マスター(TANTO)。パスワード 0 は入力無し。</summary>
    Public Class mclsTANTO

        Public mintKAISYA As Integer
        Public mlngCD As Long
        ''' <summary>
        ''' Starting at "" keeps the name from being Nothing before the first successful read.
        ''' </summary>
        Public mstrTANTO_Name As String = ""
        Public mintPassWord As Integer
        Public mintLevel As Integer

        ''' <summary>mintKAISYA・mlngCD の担当者の名前・パスワード・レベルを読む。無い時 False。</summary>
        Public Function fncTANTO_Check() As Boolean
            ' The fields are assigned only when the row is found. On False, the previous name,
            ' password and level remain, so callers should check the return value.
            Return clsSITZ.ClsDBCmd.fncReadRow("select NM, PASSWORD, TLEVEL from TANTO where KAISYA = :KAISYA and CD = :CD",
                Sub(dr)
                    mstrTANTO_Name = fncStr(dr("NM"))
                    mintPassWord = fncInt(dr("PASSWORD"))
                    mintLevel = fncInt(dr("TLEVEL"))
                End Sub, "KAISYA", mintKAISYA, "CD", mlngCD)
        End Function

    End Class

End Namespace
