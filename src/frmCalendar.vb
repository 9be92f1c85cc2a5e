Namespace FrmCalendar

    ''' <summary>
    ''' 日付選択ダイアログ（subShowCalendar 用）。日付のクリック（ダブルクリックも最初のクリックで決定）・Enter で決定、Esc で取消。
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

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            Select Case keyData
                Case Keys.Enter
                    subDecide()
                    Return True
                Case Keys.Escape
                    Me.DialogResult = DialogResult.Cancel
                    Return True
            End Select
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

    End Class

End Namespace
