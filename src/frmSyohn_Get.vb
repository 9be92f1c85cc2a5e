'***********************************************************************************
' 商品検索画面
'   会社 mintInKaisya、店舗 mintInTenpo (0 = 全店舗。TENPO 0 の商品は全店舗共通) の商品 (削除されていないもの) を
'   JAN・商品名・品番・カラー・サイズで一覧表示し、入力した文字 (商品名・品番・JAN に含む) で絞り込む。
'   カラー・サイズは名称入力 (mblnIn*NameType) なら名称、そうでなければ「コード : 名称」で表示。
'   一度作られ何度も表示されるので、表示の度に一覧を作り直す。
'***********************************************************************************
Imports Oracle.DataAccess.Client

Namespace FrmSyohn_Get

    Public Class frmSyohn_Get
        Inherits Form

        '入力
        Public mintInKaisya As Integer
        Public mintInTenpo As Integer
        Public mblnInColorNameType As Boolean
        Public mblnInSizeNameType As Boolean
        Public mbln初期表示 As Boolean
        '出力
        Public mblnOutFlag As Boolean
        Public mlngOutCD As Long

        Private ReadOnly txtKey As New TextBox
        Private ReadOnly dgvList As New DataGridView

        Public Sub New()
            Me.Text = "商品検索"
            Me.Font = New Font("ＭＳ ゴシック", 11.25!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
            Me.Size = New Size(860, 520)
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False

            With dgvList
                .Dock = DockStyle.Fill
                .ReadOnly = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .RowHeadersVisible = False
                .MultiSelect = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .AutoGenerateColumns = False
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "CD", .HeaderText = "JAN", .Width = 140})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "NM", .HeaderText = "商品名", .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "HINBAN", .HeaderText = "品番", .Width = 150})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "COLOR_DSP", .HeaderText = "カラー", .Width = 140})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "SIZE_DSP", .HeaderText = "サイズ", .Width = 120})
            End With
            AddHandler dgvList.CellDoubleClick, Sub(s, e) If e.RowIndex >= 0 Then sub選択()

            Dim pnlKey As New Panel With {.Dock = DockStyle.Top, .Height = 36}
            txtKey.Location = New Point(120, 6)
            txtKey.Width = 300
            Dim btnFind As New Button With {.Text = "検索", .Size = New Size(80, 26), .Location = New Point(428, 5)}
            AddHandler btnFind.Click, Sub() subList表示()
            pnlKey.Controls.AddRange(New Control() {New Label With {.Text = "検索文字:", .Location = New Point(8, 9), .Size = New Size(110, 22), .TextAlign = ContentAlignment.MiddleRight}, txtKey, btnFind, _
                                                    New Label With {.Text = "（商品名・品番・JAN に含む文字）", .Location = New Point(516, 9), .AutoSize = True}})

            Dim pnlButton As New Panel With {.Dock = DockStyle.Bottom, .Height = 44, .Width = Me.ClientSize.Width}
            Dim btnOK As New Button With {.Text = "選択", .Size = New Size(100, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
            Dim btnCancel As New Button With {.Text = "キャンセル", .Size = New Size(110, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
            btnOK.Location = New Point(Me.ClientSize.Width - 224, 7)
            btnCancel.Location = New Point(Me.ClientSize.Width - 118, 7)
            AddHandler btnOK.Click, Sub() sub選択()
            AddHandler btnCancel.Click, Sub() subキャンセル()
            pnlButton.Controls.AddRange(New Control() {btnOK, btnCancel})

            Me.Controls.Add(dgvList)
            Me.Controls.Add(pnlKey)
            Me.Controls.Add(pnlButton)
        End Sub

        '表示の度に、検索文字を消して一覧を作る
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Me.Visible Then Exit Sub
            mblnOutFlag = False
            mlngOutCD = 0
            txtKey.Text = ""
            Me.Text = "商品検索　" & If(mintInTenpo = 0, "（全店舗）", "（店舗 " & mintInTenpo.ToString & "）")
            Call subList表示()
            Me.ActiveControl = txtKey
        End Sub

        Private Sub subList表示()
            Dim strSQL As String = _
                "select S.CD, S.NM, S.HINBAN, S.COLOR, S.SSIZE, S.COLONO, S.SIZENO, C.NM as COLONM, Z.NM as SIZENM" & _
                " from SYOHN S" & _
                " left join SNAME C on C.KAISYA = S.KAISYA and C.KUBN = 8 and C.CD = S.COLONO" & _
                " left join SNAME Z on Z.KAISYA = S.KAISYA and Z.KUBN = 6 and Z.CD = S.SIZENO" & _
                " where S.KAISYA = :KAISYA and NVL(S.DELDATE, 0) = 0"
            Dim cmd As New OracleCommand With {.Connection = gobjCommDB.mcnnMate, .BindByName = True}
            cmd.Parameters.Add("KAISYA", mintInKaisya)
            If mintInTenpo <> 0 Then
                strSQL &= " and S.TENPO in (0, :TENPO)"
                cmd.Parameters.Add("TENPO", mintInTenpo)
            End If
            If txtKey.Text.Trim <> "" Then
                strSQL &= " and (S.NM like :KEY or S.HINBAN like :KEY or concat(S.CD, '') like :KEY)"
                cmd.Parameters.Add("KEY", "%" & txtKey.Text.Trim & "%")
            End If
            cmd.CommandText = strSQL & " order by S.HINBAN, S.CD"

            Dim dtb As New DataTable
            Try
                Dim dap As New OracleDataAdapter(cmd)
                dap.Fill(dtb)
            Catch ex As Exception
                gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
            Finally
                cmd.Dispose()
            End Try

            '表示用のカラー・サイズ
            dtb.Columns.Add("COLOR_DSP", GetType(String))
            dtb.Columns.Add("SIZE_DSP", GetType(String))
            For Each dr As DataRow In dtb.Rows
                dr("COLOR_DSP") = fnc名称表示(mblnInColorNameType, dr("COLOR"), dr("COLONO"), dr("COLONM"))
                dr("SIZE_DSP") = fnc名称表示(mblnInSizeNameType, dr("SSIZE"), dr("SIZENO"), dr("SIZENM"))
            Next
            dgvList.DataSource = dtb
        End Sub

        Private Function fnc名称表示(ByVal blnNameType As Boolean, ByVal objName As Object, ByVal objNo As Object, ByVal objNoName As Object) As String
            If blnNameType Then
                Return If(IsDBNull(objName), "", objName.ToString.Trim)
            End If
            Dim intNo As Integer = If(IsDBNull(objNo), 0, CInt(objNo))
            Return intNo.ToString.PadLeft(4) & " : " & If(IsDBNull(objNoName), "", objNoName.ToString.Trim)
        End Function

        Private Sub sub選択()
            If dgvList.CurrentRow Is Nothing Then Exit Sub
            mlngOutCD = CLng(CType(dgvList.CurrentRow.DataBoundItem, DataRowView)("CD"))
            mblnOutFlag = True
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Sub subキャンセル()
            mblnOutFlag = False
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            Select Case keyData
                Case Keys.Enter
                    If Me.ActiveControl Is txtKey Then
                        Call subList表示()
                        dgvList.Focus()
                    Else
                        Call sub選択()
                    End If
                    Return True
                Case Keys.Down
                    If Me.ActiveControl Is txtKey Then
                        dgvList.Focus()
                        Return True
                    End If
                Case Keys.Escape
                    Call subキャンセル()
                    Return True
            End Select
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

    End Class

End Namespace
