' 代用品: GrapeCity MultiRow (GrapeCity.Win.MultiRow.dll) のイベント引数
'   CellEventArgs, CellValidatingEventArgs, EditingControlShowingEventArgs.
' 製品のコードではない。frmH0322MT が使う範囲だけを自作したもの。

Namespace GrapeCity.Win.MultiRow

    ''' <summary>CellEnter / CellContentClick / CellMouseEnter</summary>
    Public Class CellEventArgs
        Inherits EventArgs

        Friend Sub New(intRow As Integer, strName As String)
            RowIndex = intRow
            CellName = strName
        End Sub

        ''' <summary>
        ''' Only the row index and cell name are carried here; MultiRow's CellEventArgs also gives
        ''' the cell index.
        ''' </summary>
        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property CellName As String
    End Class

    ''' <summary>CellValidating: FormattedValue = 編集中の文字 (編集していなければ値の文字)。Cancel = セルに留まり編集を続ける</summary>
    Public Class CellValidatingEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Friend Sub New(objValue As Object)
            FormattedValue = objValue
        End Sub

        Public ReadOnly Property FormattedValue As Object
    End Class

    ''' <summary>EditingControlShowing: Control = 編集に使う TextBox / NumericUpDownEditingControl</summary>
    Public Class EditingControlShowingEventArgs
        Inherits EventArgs

        Friend Sub New(ctl As Control)
            Control = ctl
        End Sub

        Public ReadOnly Property Control As Control
    End Class

End Namespace
