Namespace FrmCalendar

    ''' <summary>
    ''' 日付選択ダイアログ（subShowCalendar 用）。日付のクリック（ダブルクリックも最初のクリックで決定）・Enter で決定、Esc で取消。
    ''' 決定した日付は mdtmDate。
    ''' </summary>
    Public Class frmCalendar
        Inherits frmPickBase

        ''' <summary>
        ''' WithEvents is needed for the Handles clause on DateSelected below.
        ''' </summary>
        Private WithEvents mcalDate As New MonthCalendar
        Public mdtmDate As Date

        Public Sub New(ByVal dtmDate As Date)
            ' The starting date is kept, so after a cancel mdtmDate still holds the date that was
            ' passed in.
            mdtmDate = dtmDate
            mcalDate.MaxSelectionCount = 1
            mcalDate.SetDate(dtmDate)
            mcalDate.Location = New Point(0, 0)
            Me.Text = "カレンダー"
            Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
            ' With a manual start position, the caller sets Location before showing the dialog.
            Me.StartPosition = FormStartPosition.Manual
            Me.ShowInTaskbar = False
            Me.Controls.Add(mcalDate)
            Me.ClientSize = mcalDate.Size
        End Sub

        Protected Overrides Sub sub選択()
            ' Because MaxSelectionCount is 1, SelectionStart is the one chosen day; .Date drops
            ' any time part.
            mdtmDate = mcalDate.SelectionStart.Date
            Me.DialogResult = DialogResult.OK
        End Sub

        Protected Overrides Sub subキャンセル()
            Me.DialogResult = DialogResult.Cancel
        End Sub

        ''' <summary>
        ''' DateSelected fires on the first click, so the first click of a double click already
        ''' decides the date.
        ''' </summary>
        Private Sub mcalDate_DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs) Handles mcalDate.DateSelected
            sub選択()
        End Sub

    End Class

End Namespace
