Namespace FrmCalendar

    ''' <summary>
    ''' 日付選択ダイアログ（subShowCalendar 用）。日付のクリック・Enter で決定、Esc で取消。
    ''' 決定した日付は mdtmDate。
    ''' </summary>
    Public Class frmCalendar
        Inherits Form

        Private WithEvents mcalDate As New MonthCalendar
        Public mdtmDate As Date

        Public Sub New(ByVal dtmDate As Date)
            mdtmDate = dtmDate
            mcalDate.MaxSelectionCount = 1
            mcalDate.SetDate(dtmDate)
            mcalDate.Location = New Point(0, 0)
            Me.Text = "カレンダー"
            Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
            Me.StartPosition = FormStartPosition.Manual
            Me.ShowInTaskbar = False
            Me.KeyPreview = True
            Me.Controls.Add(mcalDate)
            Me.ClientSize = mcalDate.Size
        End Sub

        Private Sub subDecide()
            mdtmDate = mcalDate.SelectionStart.Date
            Me.DialogResult = DialogResult.OK
        End Sub

        Private Sub mcalDate_DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs) Handles mcalDate.DateSelected
            subDecide()
        End Sub

        Private Sub mcalDate_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles mcalDate.DoubleClick
            subDecide()
        End Sub

        Private Sub frmCalendar_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            If e.KeyCode = Keys.Enter Then
                e.Handled = True
                subDecide()
            ElseIf e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.DialogResult = DialogResult.Cancel
            End If
        End Sub

    End Class

End Namespace
