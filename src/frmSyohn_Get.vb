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
        Inherits frmPickBase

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
            sub画面設定(Me, "商品検索", False)
            Me.Size = New Size(860, 520)

            sub一覧設定(dgvList, AddressOf sub選択)
            With dgvList
                .Dock = DockStyle.Fill
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "CD", .HeaderText = "JAN", .Width = 140})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "NM", .HeaderText = "商品名", .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "HINBAN", .HeaderText = "品番", .Width = 150})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "COLOR_DSP", .HeaderText = "カラー", .Width = 140})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "SIZE_DSP", .HeaderText = "サイズ", .Width = 120})
            End With

            Dim pnlKey As New Panel With {.Dock = DockStyle.Top, .Height = 36}
            txtKey.Location = New Point(120, 6)
            txtKey.Width = 300
            Dim btnFind As New Button With {.Text = "検索", .Size = New Size(80, 26), .Location = New Point(428, 5)}
            AddHandler btnFind.Click, Sub() subList表示()
            pnlKey.Controls.AddRange(New Control() {New Label With {.Text = "検索文字:", .Location = New Point(8, 9), .Size = New Size(110, 22), .TextAlign = ContentAlignment.MiddleRight}, txtKey, btnFind, _
                                                    New Label With {.Text = "（商品名・品番・JAN に含む文字）", .Location = New Point(516, 9), .AutoSize = True}})

            Me.Controls.Add(dgvList)
            Me.Controls.Add(pnlKey)
            subボタン欄(Me, "選択", AddressOf sub選択, AddressOf subキャンセル)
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
            Dim dtb As DataTable = fnc一覧読込(cmd, strSQL)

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
                Return fncStr(objName).Trim
            End If
            Dim intNo As Integer = fncInt(objNo)
            Return intNo.ToString.PadLeft(4) & " : " & fncStr(objNoName).Trim
        End Function

        Protected Overrides Sub sub選択()
            If dgvList.CurrentRow Is Nothing Then Exit Sub
            mlngOutCD = CLng(CType(dgvList.CurrentRow.DataBoundItem, DataRowView)("CD"))
            mblnOutFlag = True
            sub閉じる(DialogResult.OK)
        End Sub

        Protected Overrides Sub subキャンセル()
            mblnOutFlag = False
            sub閉じる(DialogResult.Cancel)
        End Sub

        '検索文字の Enter は検索して一覧へ、↓は一覧へ
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If Me.ActiveControl Is txtKey AndAlso (keyData = Keys.Enter OrElse keyData = Keys.Down) Then
                If keyData = Keys.Enter Then Call subList表示()
                dgvList.Focus()
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

    End Class

End Namespace
