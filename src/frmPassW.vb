'***********************************************************************************
' パスワード入力画面
'   入力した番号を mintPassWord に持つ (キャンセル時は -1)。
'   確定時、その番号が処理中の担当者 (gintIni会社・glngIni担当者) のパスワードなら DialogResult.Yes、違えば No。
'   担当者変更 (gobjPassWord) では呼び出し側が mintPassWord を新しい担当者のパスワードと比べるため、
'   ここで読んだ gobjTanto は元の担当者に読み直して返す。
'***********************************************************************************
Namespace FrmPassWard

    Public Class frmPassW
        Inherits frmPickBase

        ''' <summary>
        ''' -1 after each show or a cancel. 0 when the typed text is not a number.
        ''' </summary>
        Public mintPassWord As Integer

        Private ReadOnly txtPass As New TextBox

        Public Sub New()
            sub画面設定(Me, "パスワード入力", True)
            Me.ClientSize = New Size(300, 110)

            txtPass.Location = New Point(120, 18)
            txtPass.Width = 150
            ' Nine digits keep any input within Integer range: 999,999,999 is below 2,147,483,647,
            ' so the TryParse of digits can't overflow.
            txtPass.MaxLength = 9
            txtPass.PasswordChar = "*"c
            txtPass.TextAlign = HorizontalAlignment.Right
            Dim btnOK As New Button With {.Text = "確定", .Size = New Size(90, 30), .Location = New Point(84, 66)}
            Dim btnCancel As New Button With {.Text = "キャンセル", .Size = New Size(110, 30), .Location = New Point(180, 66)}
            AddHandler btnOK.Click, Sub() sub選択()
            AddHandler btnCancel.Click, Sub() subキャンセル()
            Me.Controls.AddRange(New Control() {New Label With {.Text = "パスワード:", .Location = New Point(8, 20), .Size = New Size(110, 22), .TextAlign = ContentAlignment.MiddleRight}, _
                                                txtPass, btnOK, btnCancel})
        End Sub

        '表示の度に入力を消す
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Me.Visible Then Exit Sub
            mintPassWord = -1
            txtPass.Text = ""
            Me.ActiveControl = txtPass
        End Sub

        '確定 (Enter・確定ボタン)
        Protected Overrides Sub sub選択()
            Dim intWork As Integer
            ' Empty or non-numeric input becomes 0, which is then compared like any other
            ' password.
            mintPassWord = If(Integer.TryParse(txtPass.Text.Trim, intWork), intWork, 0)

            '処理中の担当者のパスワードと比べる
            Dim intOldKaisya As Integer = gobjTanto.mintKAISYA
            Dim lngOldCD As Long = gobjTanto.mlngCD
            gobjTanto.mintKAISYA = gintIni会社
            gobjTanto.mlngCD = glngIni担当者
            ' If fncTANTO_Check returns False, the password isn't compared and the result is No.
            Dim blnOK As Boolean = gobjTanto.fncTANTO_Check AndAlso gobjTanto.mintPassWord = mintPassWord
            '別の担当者を読んでいた時は、その担当者に読み直す
            If intOldKaisya <> gintIni会社 OrElse lngOldCD <> glngIni担当者 Then
                gobjTanto.mintKAISYA = intOldKaisya
                gobjTanto.mlngCD = lngOldCD
                gobjTanto.fncTANTO_Check()
            End If

            sub閉じる(If(blnOK, DialogResult.Yes, DialogResult.No))
        End Sub

        Protected Overrides Sub subキャンセル()
            mintPassWord = -1
            ' Cancel also returns No, not Cancel, so callers see it as a failed check.
            ' mintPassWord = -1 is what tells a cancel apart.
            sub閉じる(DialogResult.No)
        End Sub

    End Class

End Namespace
