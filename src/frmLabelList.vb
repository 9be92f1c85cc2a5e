'***********************************************************************************
' ラベル一覧
'   glstLayOut (例 "  01_値札.mllay") を一覧表示し、選んだラベルの番号 (ファイル名の先頭の数字) を
'   gintOutLabel に返す (選ばなければ 0)。既定のインスタンスで何度も表示されるので、表示の度に作り直す。
'***********************************************************************************
Public Class frmLabelList
    Inherits frmPickBase

    Public gintOutLabel As Integer

    Private ReadOnly lstLabel As New ListBox

    Public Sub New()
        sub画面設定(Me, "ラベル一覧", True)
        Me.ClientSize = New Size(340, 300)

        lstLabel.Dock = DockStyle.Fill
        lstLabel.IntegralHeight = False
        AddHandler lstLabel.DoubleClick, Sub() sub選択()

        Me.Controls.Add(lstLabel)
        subボタン欄(Me, "選択", AddressOf sub選択, AddressOf subキャンセル)
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        ' Runs only when the form becomes visible. Each show therefore starts with result 0 and
        ' the current glstLayOut contents.
        If Not Me.Visible Then Exit Sub
        gintOutLabel = 0
        lstLabel.Items.Clear()
        For Each strName As String In glstLayOut
            lstLabel.Items.Add(strName)
        Next
        ' Preselects the first label so Enter picks it at once. An empty list leaves nothing
        ' selected, and sub選択 then does nothing.
        If lstLabel.Items.Count > 0 Then lstLabel.SelectedIndex = 0
        Me.ActiveControl = lstLabel
    End Sub

    Protected Overrides Sub sub選択()
        If lstLabel.SelectedItem Is Nothing Then Exit Sub
        ' Takes the leading digits after trimming, e.g. " 07_A.mllay" gives "07" and then 7. A
        ' name with no leading digits yields 0 but still closes with OK.
        Dim strNo As String = New String(lstLabel.SelectedItem.ToString.Trim.TakeWhile(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray)
        gintOutLabel = If(strNo = "", 0, CInt(strNo))
        sub閉じる(DialogResult.OK)
    End Sub

    Protected Overrides Sub subキャンセル()
        gintOutLabel = 0
        sub閉じる(DialogResult.Cancel)
    End Sub

End Class
