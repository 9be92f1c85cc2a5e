'***********************************************************************************
' ラベル一覧
'   glstLayOut (例 "  01_値札.mllay") を一覧表示し、選んだラベルの番号 (ファイル名の先頭の数字) を
'   gintOutLabel に返す (選ばなければ 0)。既定のインスタンスで何度も表示されるので、表示の度に作り直す。
'***********************************************************************************
Public Class frmLabelList
    Inherits Form

    Public gintOutLabel As Integer

    Private ReadOnly lstLabel As New ListBox

    Public Sub New()
        Me.Text = "ラベル一覧"
        Me.Font = New Font("ＭＳ ゴシック", 11.25!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.ClientSize = New Size(340, 300)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False

        lstLabel.Dock = DockStyle.Fill
        lstLabel.IntegralHeight = False
        AddHandler lstLabel.DoubleClick, Sub() sub選択()

        Dim pnlButton As New Panel With {.Dock = DockStyle.Bottom, .Height = 44}
        Dim btnOK As New Button With {.Text = "選択", .Size = New Size(100, 30), .Location = New Point(116, 7)}
        Dim btnCancel As New Button With {.Text = "キャンセル", .Size = New Size(110, 30), .Location = New Point(222, 7)}
        AddHandler btnOK.Click, Sub() sub選択()
        AddHandler btnCancel.Click, Sub() subキャンセル()
        pnlButton.Controls.AddRange(New Control() {btnOK, btnCancel})

        Me.Controls.Add(lstLabel)
        Me.Controls.Add(pnlButton)
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Not Me.Visible Then Exit Sub
        gintOutLabel = 0
        lstLabel.Items.Clear()
        If glstLayOut IsNot Nothing Then
            For Each strName As String In glstLayOut
                lstLabel.Items.Add(strName)
            Next
        End If
        If lstLabel.Items.Count > 0 Then lstLabel.SelectedIndex = 0
        Me.ActiveControl = lstLabel
    End Sub

    Private Sub sub選択()
        If lstLabel.SelectedItem Is Nothing Then Exit Sub
        Dim strNo As String = New String(lstLabel.SelectedItem.ToString.Trim.TakeWhile(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray)
        gintOutLabel = If(strNo = "", 0, CInt(strNo))
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub subキャンセル()
        gintOutLabel = 0
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Enter
                Call sub選択()
                Return True
            Case Keys.Escape
                Call subキャンセル()
                Return True
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

End Class
