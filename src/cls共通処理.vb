Namespace cls共通処理

    ''' <summary>
    ''' 税込・税抜金額の計算。decRate は税率（%）、intDigits は残す小数桁数、
    ''' intRound は端数処理（0:四捨五入 1:切上げ 2:切捨て、fncRound と同じ）。
    ''' </summary>
    Public Class mcls共通TAX

        ''' <summary>税抜金額 → 税込金額（例 1000, 10% → 1100）</summary>
        Public Function GetPriceWithTax(ByVal decPrice As Decimal, ByVal decRate As Decimal, ByVal intDigits As Integer, ByVal intRound As Integer) As Decimal
            Return fncRound(decPrice * (100 + decRate) / 100, intDigits, intRound)
        End Function

        ''' <summary>税込金額 → 税抜金額（例 1100, 10% → 1000）</summary>
        Public Function GetPriceWithoutTax(ByVal decPrice As Decimal, ByVal decRate As Decimal, ByVal intDigits As Integer, ByVal intRound As Integer) As Decimal
            Return fncRound(decPrice * 100 / (100 + decRate), intDigits, intRound)
        End Function

    End Class

End Namespace
