'***********************************************************************************
' 選択・入力ダイアログの共通部分
'   Enter で sub選択、Esc で subキャンセル (中身は派生画面で書く)。
'   画面の体裁・読み取り専用の一覧・下端のボタン欄・一覧の読み込みは共通の部品 (画面設定も使う)。
'***********************************************************************************
Imports Oracle.DataAccess.Client

''' <summary>
''' Derived forms implement sub選択 and subキャンセル. The Friend Shared helpers take any Form, so
''' frmH0322MT_設定 uses them without inheriting.
''' </summary>
Public MustInherit Class frmPickBase
    Inherits Form

    Protected MustOverride Sub sub選択()
    Protected MustOverride Sub subキャンセル()

    ''' <summary>
    ''' Enter and Esc are caught before the focused control handles them, so Enter in a grid selects
    ''' rather than moving down a row. Overrides in derived forms check their own keys first and
    ''' then call this.
    ''' </summary>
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

    '結果を返して閉じる
    Protected Sub sub閉じる(ByVal enmResult As DialogResult)
        Me.DialogResult = enmResult
        Me.Close()
    End Sub

    '画面の体裁 (ＭＳ ゴシック、親の中央、最小化・タスクバー無し。blnFixed: 大きさ固定)。大きさは呼び出し側が後で設定する
    Friend Shared Sub sub画面設定(ByVal frm As Form, ByVal strText As String, ByVal blnFixed As Boolean)
        frm.Text = strText
        frm.Font = New Font("ＭＳ ゴシック", 11.25!, FontStyle.Regular, GraphicsUnit.Point, 128)
        frm.StartPosition = FormStartPosition.CenterParent
        ' Only fixed forms lose the resizable border and maximize box. Minimize and the taskbar
        ' entry are turned off for every form.
        If blnFixed Then
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.MaximizeBox = False
        End If
        frm.MinimizeBox = False
        frm.ShowInTaskbar = False
    End Sub

    '読み取り専用の一覧 (1 行ずつ選ぶ。ダブルクリックで subPick)
    Friend Shared Sub sub一覧設定(ByVal dgv As DataGridView, ByVal subPick As Action)
        With dgv
            .ReadOnly = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .RowHeadersVisible = False
            .MultiSelect = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .AutoGenerateColumns = False
        End With
        ' RowIndex is -1 for the header row, so double-clicking a column header doesn't pick
        ' anything.
        AddHandler dgv.CellDoubleClick, Sub(s, e) If e.RowIndex >= 0 Then subPick()
    End Sub

    '下端のボタン欄 (右寄せの strOK・キャンセル)。ドッキング順のため、他のコントロールを追加した後で呼ぶ
    Friend Shared Sub subボタン欄(ByVal frm As Form, ByVal strOK As String, ByVal subOK As Action, ByVal subCancel As Action)
        ' Positions use the current client width, so the form size must be set before this call.
        ' For example, width 784 puts OK at x=560 and Cancel at x=666, ending 8 px from the edge.
        ' The right anchor keeps them there on resize.
        Dim pnlButton As New Panel With {.Dock = DockStyle.Bottom, .Height = 44, .Width = frm.ClientSize.Width}
        Dim btnOK As New Button With {.Text = strOK, .Size = New Size(100, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Dim btnCancel As New Button With {.Text = "キャンセル", .Size = New Size(110, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        btnOK.Location = New Point(frm.ClientSize.Width - 224, 7)
        btnCancel.Location = New Point(frm.ClientSize.Width - 118, 7)
        AddHandler btnOK.Click, Sub() subOK()
        AddHandler btnCancel.Click, Sub() subCancel()
        pnlButton.Controls.AddRange(New Control() {btnOK, btnCancel})
        frm.Controls.Add(pnlButton)
    End Sub

    '一覧の SELECT (結び付け済み) を読んで命令を閉じる。読めない時はログを出し、その時までの表を返す
    Protected Shared Function fnc一覧読込(ByVal cmd As OracleCommand, ByVal strSQL As String) As DataTable
        Dim dtb As New DataTable
        Try
            ' Fills a fresh table. If the read fails partway, the rows already filled stay in dtb
            ' and are returned.
            Call New OracleDataAdapter(cmd).Fill(dtb)
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
        Finally
            ' Disposed in Finally whether or not the read succeeded, so the caller must not reuse
            ' cmd.
            cmd.Dispose()
        End Try
        Return dtb
    End Function

End Class
