' 代用品: GrapeCity MultiRow (GrapeCity.Win.MultiRow.dll) の編集コントロール
'   NumericUpDownEditingControl (数値セル用) と TextBoxEditingControl (文字セル用、非公開)。
' 製品のコードではない。frmH0322MT が使う範囲だけを自作したもの。
' グリッドが処理するキー (Enter など) や最初の 1 文字は、グリッドがここの sub… を呼んで
' KeyDown / KeyPress / DoubleClick のハンドラへ先に渡す。
Imports System.Globalization

Namespace GrapeCity.Win.MultiRow

    ''' <summary>
    ''' 数値セルの編集コントロール。入力中の文字は整形しない (打った文字のまま CellValidating の FormattedValue になる)。
    ''' Value を設定したときだけ文字を整形し直す。
    ''' </summary>
    Public Class NumericUpDownEditingControl
        Inherits NumericUpDown

        Private mblnNoUpdate As Boolean

        Friend Sub New()
            InterceptArrowKeys = False              ' ↑↓ は行の移動に使う
            BorderStyle = BorderStyle.None
            TabStop = False
        End Sub

        ''' <summary>中の入力欄</summary>
        Friend Function fncEditBox() As TextBox
            Return Controls.OfType(Of TextBox)().FirstOrDefault()
        End Function

        ''' <summary>入力欄へ文字をそのまま置く (NumericUpDown.Text の設定は整形されることがある)</summary>
        Friend Sub subSetText(strText As String)
            fncEditBox().Text = strText
        End Sub

        ''' <summary>入力中の文字を読んで Value にする。文字は書き換えない</summary>
        Protected Overrides Sub ValidateEditText()
            Dim decVal As Decimal
            If Decimal.TryParse(Text.Replace(",", ""), NumberStyles.Number, CultureInfo.CurrentCulture, decVal) Then
                mblnNoUpdate = True
                Try
                    Value = Math.Min(Math.Max(decVal, Minimum), Maximum)
                Finally
                    mblnNoUpdate = False
                End Try
            End If
        End Sub

        Protected Overrides Sub UpdateEditText()
            If Not mblnNoUpdate Then MyBase.UpdateEditText()
        End Sub

        Friend Sub subKeyDown(e As KeyEventArgs)
            OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If TypeOf Parent Is GcMultiRow Then CType(Parent, GcMultiRow).subRestoreFocus()
        End Sub

        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e)
            If TypeOf Parent Is GcMultiRow Then CType(Parent, GcMultiRow).subRestoreFocus()
        End Sub

        ''' <summary>文字チェック (NumericUpDown 本体と KeyPress ハンドラ) を通ったら入力欄へ入れる</summary>
        Friend Sub subKeyPress(e As KeyPressEventArgs)
            OnTextBoxKeyPress(Me, e)
            If Not e.Handled Then fncEditBox().SelectedText = e.KeyChar
        End Sub

        Friend Sub subDoubleClick()
            OnDoubleClick(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            ' ホイールで値を変えない
        End Sub
    End Class

    ''' <summary>
    ''' Declared Friend here, so a handler of EditingControlShowing cannot test for or cast to this
    ''' type and sees it only as a TextBox; in MultiRow, TextBoxEditingControl is a public class.
    ''' </summary>
    Friend Class TextBoxEditingControl
        Inherits TextBox

        Public Sub New()
            AutoSize = False
            BorderStyle = BorderStyle.None
            TabStop = False
        End Sub

        Friend Sub subKeyDown(e As KeyEventArgs)
            OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If TypeOf Parent Is GcMultiRow Then CType(Parent, GcMultiRow).subRestoreFocus()
        End Sub

        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e)
            If TypeOf Parent Is GcMultiRow Then CType(Parent, GcMultiRow).subRestoreFocus()
        End Sub

        Friend Sub subKeyPress(e As KeyPressEventArgs)
            OnKeyPress(e)
            If Not e.Handled Then SelectedText = e.KeyChar
        End Sub

        Friend Sub subDoubleClick()
            OnDoubleClick(EventArgs.Empty)
        End Sub
    End Class

End Namespace
