'***********************************************************************************
' 伝票検索画面 (DENP_GET)
'   gintInDenpNo 33: 発注伝票 (HACY/HACYM) の中で未入荷の行 (SIKOSU < KOSU かつ SIENDDATE = 0) があるもの
'                37: 仕入伝票 (SITZ)
'   会社 gintInIKaisya の伝票を、区分 (SITZ.KUBN 1/2/11/12)・店舗・仕入先・処理日付・伝票日付・伝票番号・担当者
'   (いずれも 0 = 指定なし) で絞って一覧表示し、選ばれた伝票のキーを gintOut* に返す。
'   接続は呼び出し側が mcnnMate に渡す。一度作られ何度も表示されるので、表示の度に一覧を作り直す。
'***********************************************************************************
Imports Oracle.DataAccess.Client

Namespace FrmDENP_Get

    ''' <summary>
    ''' One instance is reused: the caller sets the gintIn* fields and mcnnMate, then shows the
    ''' dialog. Each show rebuilds the list from those inputs, and a pick fills the gintOut* fields
    ''' and sets gblnOutFlag.
    ''' </summary>
    Public Class frmDENP_Get
        Inherits frmPickBase

        '入力
        Public mcnnMate As OracleConnection
        Public gintInMode As Integer
        ''' <summary>
        ''' The value 33 runs the order (HACY) query. Any other value runs the purchase (SITZ)
        ''' query.
        ''' </summary>
        Public gintInDenpNo As Integer
        Public gintInIKaisya As Integer
        Public gintIn区分 As Integer
        Public gintIn処理日付 As Integer
        Public gintIn伝票日付 As Integer
        Public gintIn店舗 As Integer
        ''' <summary>
        ''' Staff is filtered only in the SITZ query.
        ''' </summary>
        Public glngIn担当者 As Long
        Public gintIn伝票番号 As Integer
        Public gintIn仕入先 As Integer
        '出力
        Public gblnOutFlag As Boolean
        Public gintOut区分 As Integer
        Public gintOut店舗 As Integer
        Public gintOut仕入先 As Integer
        Public gintOut処理日付 As Integer
        Public gintOut伝票日付 As Integer
        Public gintOut伝票番号 As Integer
        ''' <summary>
        ''' Returns SEQ, the key that joins HACY to its HACYM lines.
        ''' </summary>
        Public gintOut連番 As Integer

        Private ReadOnly dgvList As New DataGridView
        Private ReadOnly lblCond As New Label

        Public Sub New()
            sub画面設定(Me, "伝票検索", False)
            Me.Size = New Size(900, 520)

            sub一覧設定(dgvList, AddressOf sub選択)
            With dgvList
                .Dock = DockStyle.Fill
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "S_DATE_DSP", .HeaderText = "処理日付", .Width = 100})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "DDATE_DSP", .HeaderText = "伝票日付", .Width = 100})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "DENP", .HeaderText = "伝票番号", .Width = 90})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "TENPO_DSP", .HeaderText = "店舗", .Width = 150})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "SIIRE_DSP", .HeaderText = "仕入先", .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "KUBN_DSP", .HeaderText = "区分", .Width = 110})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "KOSU", .HeaderText = "数量", .Width = 80})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "KIN", .HeaderText = "原価金額", .Width = 110})
                ' Indexes 2, 6 and 7 are the slip number, quantity and cost amount, following the
                ' Add order above; adding or reordering columns means updating these indexes.
                .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' A quantity of 1234.5 shows as "1,234.5", and 1234 shows as "1,234".
                .Columns(6).DefaultCellStyle.Format = "#,##0.##"
                .Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(7).DefaultCellStyle.Format = "#,##0"
            End With

            lblCond.Dock = DockStyle.Top
            lblCond.Height = 28
            lblCond.TextAlign = ContentAlignment.MiddleLeft

            ' lblCond is added after the grid, so it docks to the top first and the Fill grid
            ' takes the space left below it.
            Me.Controls.Add(dgvList)
            Me.Controls.Add(lblCond)
            subボタン欄(Me, "選択", AddressOf sub選択, AddressOf subキャンセル)
        End Sub

        '表示の度に、その時の条件で一覧を作る
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            ' VisibleChanged also fires on hide; only showing rebuilds the list.
            If Not Me.Visible Then Exit Sub
            ' Cleared so an earlier pick is not reported after this showing is cancelled.
            gblnOutFlag = False
            Me.Text = If(gintInDenpNo = 33, "発注伝票検索（未入荷）", "仕入伝票検索")
            ' The label shows only class, store and supplier, not the date, slip number or staff
            ' filters.
            lblCond.Text = " 区分:" & If(gintIn区分 = 0, "全て", fnc区分名(gintIn区分)) & _
                           "　店舗:" & If(gintIn店舗 = 0, "全て", gintIn店舗.ToString) & _
                           "　仕入先:" & If(gintIn仕入先 = 0, "全て", gintIn仕入先.ToString)
            Call subList表示()
            ' The grid gets focus so Enter picks the current row straight away.
            Me.ActiveControl = dgvList
        End Sub

        Private Shared Function fnc区分名(ByVal intKUBN As Integer) As String
            Select Case intKUBN
                Case 1 : Return "01 仕入"
                Case 2 : Return "02 返品"
                Case 11 : Return "11 現金仕入"
                Case 12 : Return "12 現金返品"
            End Select
            ' Unknown classes are shown as a two-digit code: 5 gives "05".
            Return intKUBN.ToString("00")
        End Function

        Private Sub subList表示()
            Dim strSQL As String
            ' The company filter is always applied. Each other condition adds its clause and
            ' parameter only when it is non-zero.
            Dim strWhere As String = " where H.KAISYA = :KAISYA"
            ' BindByName matches parameters by name, so the order in which they are added,
            ' including TANTO later, does not have to follow the SQL.
            Dim cmd As New OracleCommand With {.Connection = mcnnMate, .BindByName = True}
            cmd.Parameters.Add("KAISYA", gintInIKaisya)
            If gintIn区分 <> 0 Then strWhere &= " and H.KUBN = :KUBN" : cmd.Parameters.Add("KUBN", gintIn区分)
            If gintIn店舗 <> 0 Then strWhere &= " and H.TENPO = :TENPO" : cmd.Parameters.Add("TENPO", gintIn店舗)
            If gintIn仕入先 <> 0 Then strWhere &= " and H.SIIRE = :SIIRE" : cmd.Parameters.Add("SIIRE", gintIn仕入先)
            If gintIn処理日付 <> 0 Then strWhere &= " and H.S_DATE = :S_DATE" : cmd.Parameters.Add("S_DATE", gintIn処理日付)
            If gintIn伝票日付 <> 0 Then strWhere &= " and H.DDATE = :DDATE" : cmd.Parameters.Add("DDATE", gintIn伝票日付)
            If gintIn伝票番号 <> 0 Then strWhere &= " and H.DENP = :DENP" : cmd.Parameters.Add("DENP", gintIn伝票番号)

            ' Header rows are grouped with their lines, and names use max() because of the
            ' grouping. KIN is the sum of quantity times DKIN: lines of 3 at 100 and 2 at 50 give
            ' KOSU 5 and KIN 400. EXISTS keeps a slip if any of its lines has SIKOSU below KOSU
            ' and no SIENDDATE. The inner join drops slips that have no lines.
            If gintInDenpNo = 33 Then
                '発注: 未入荷の行がある伝票。数量・金額は明細の合計
                strSQL = "select H.SEQ, H.S_DATE, H.DDATE, H.DENP, H.TENPO, H.SIIRE, H.KUBN," & _
                         " max(T.NM) as TENPONM, max(S.NM) as SIIRENM," & _
                         " sum(NVL(M.KOSU, 0)) as KOSU, sum(NVL(M.KOSU, 0) * NVL(M.DKIN, 0)) as KIN" & _
                         " from HACY H" & _
                         " inner join HACYM M on M.KAISYA = H.KAISYA and M.SEQ = H.SEQ" & _
                         " left join TENPO T on T.KAISYA = H.KAISYA and T.CD = H.TENPO" & _
                         " left join SIIRE S on S.KAISYA = H.KAISYA and S.CD = H.SIIRE" & _
                         strWhere & _
                         " and exists (select 1 from HACYM O where O.KAISYA = H.KAISYA and O.SEQ = H.SEQ" & _
                         " and NVL(O.SIKOSU, 0) < NVL(O.KOSU, 0) and NVL(O.SIENDDATE, 0) = 0)" & _
                         " group by H.SEQ, H.S_DATE, H.DDATE, H.DENP, H.TENPO, H.SIIRE, H.KUBN" & _
                         " order by H.S_DATE desc, H.DENP desc"
            Else
                '仕入: 担当者も指定できる
                If glngIn担当者 <> 0 Then strWhere &= " and H.TANTO = :TANTO" : cmd.Parameters.Add("TANTO", glngIn担当者)
                ' SITZ already carries header totals (TKOSU, TDKEIN), so no grouping is needed.
                ' The left joins keep slips whose store or supplier has no name row.
                strSQL = "select H.SEQ, H.S_DATE, H.DDATE, H.DENP, H.TENPO, H.SIIRE, H.KUBN," & _
                         " T.NM as TENPONM, S.NM as SIIRENM, H.TKOSU as KOSU, H.TDKEIN as KIN" & _
                         " from SITZ H" & _
                         " left join TENPO T on T.KAISYA = H.KAISYA and T.CD = H.TENPO" & _
                         " left join SIIRE S on S.KAISYA = H.KAISYA and S.CD = H.SIIRE" & _
                         strWhere & _
                         " order by H.S_DATE desc, H.DENP desc"
            End If
            cmd.CommandText = strSQL
            Dim dtb As DataTable = fnc一覧読込(cmd, strSQL)

            '表示用の項目
            For Each strCol As String In New String() {"S_DATE_DSP", "DDATE_DSP", "TENPO_DSP", "SIIRE_DSP", "KUBN_DSP"}
                ' The display columns are added after loading and filled below; the grid binds to
                ' these while the raw columns stay for sub選択.
                dtb.Columns.Add(strCol, GetType(String))
            Next
            For Each dr As DataRow In dtb.Rows
                ' An integer date gets slashes after its 4th and 6th digits: 12345678 gives
                ' "1234/56/78".
                dr("S_DATE_DSP") = Format(fncInt(dr("S_DATE")), "0000/00/00")
                dr("DDATE_DSP") = Format(fncInt(dr("DDATE")), "0000/00/00")
                ' Code and trimmed name are joined by a space: store 12 named 本店 gives "12 本店".
                dr("TENPO_DSP") = fncInt(dr("TENPO")).ToString & " " & fncStr(dr("TENPONM")).Trim
                dr("SIIRE_DSP") = fncInt(dr("SIIRE")).ToString & " " & fncStr(dr("SIIRENM")).Trim
                dr("KUBN_DSP") = fnc区分名(fncInt(dr("KUBN")))
            Next
            ' Binding a new table replaces the list from the previous showing.
            dgvList.DataSource = dtb
        End Sub

        Protected Overrides Sub sub選択()
            ' With no current row the dialog stays open and nothing is returned.
            If dgvList.CurrentRow Is Nothing Then Exit Sub
            Dim drv As DataRowView = CType(dgvList.CurrentRow.DataBoundItem, DataRowView)
            ' Values come from the raw columns, not the *_DSP text.
            gintOut区分 = fncInt(drv("KUBN"))
            gintOut店舗 = fncInt(drv("TENPO"))
            gintOut仕入先 = fncInt(drv("SIIRE"))
            gintOut処理日付 = fncInt(drv("S_DATE"))
            gintOut伝票日付 = fncInt(drv("DDATE"))
            gintOut伝票番号 = fncInt(drv("DENP"))
            gintOut連番 = fncInt(drv("SEQ"))
            ' The flag is set before closing, so the caller sees it as soon as the dialog returns.
            gblnOutFlag = True
            sub閉じる(DialogResult.OK)
        End Sub

        Protected Overrides Sub subキャンセル()
            gblnOutFlag = False
            sub閉じる(DialogResult.Cancel)
        End Sub

    End Class

End Namespace
