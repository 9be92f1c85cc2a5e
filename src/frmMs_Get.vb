'***********************************************************************************
' マスター検索画面
'   mintInMaster: 3 店舗 / 5 分類 / 8 仕入先 / 9 メーカー / 14 担当者 /
'                 13 名称 (mintInMasterSub = SNAME.KUBN: 0 ブロック, 3 季節, 6 サイズ, 8 カラー)
'   条件1・2 はコードの範囲 (From・To が共に 0 の時は条件なし)。Flag の時だけ条件行を表示・変更可。
'   一度作られ何度も表示されるので、表示の度に入力項目から一覧を作り直す。
'***********************************************************************************
Imports Oracle.DataAccess.Client

Namespace FrmMs_Get

    Public Class frmMs_Get
        Inherits frmPickBase

        '入力
        Public mintInKaisya As Integer
        ''' <summary>
        ''' Selects both the table and the title. Any value other than 3, 5, 8, 9, 13 or 14 leaves
        ''' the list empty.
        ''' </summary>
        Public mintInMaster As Integer
        ''' <summary>
        ''' Used only when mintInMaster is 13, as the KUBN filter and to pick the title.
        ''' </summary>
        Public mintInMasterSub As Integer
        ''' <summary>
        ''' Shows condition row 1. Row 2 is shown only when both this flag and mblnInCond2_Flag are
        ''' set.
        ''' </summary>
        Public mblnInCond1_Flag As Boolean
        Public mstrInCond1_Name As String = ""
        ''' <summary>
        ''' From and To are inclusive bounds on CD. The filter is skipped only when both are 0, so
        ''' From 5 To 0 still applies BETWEEN 5 AND 0 and returns no rows.
        ''' </summary>
        Public mlngInCond1_From As Long
        Public mlngInCond1_To As Long
        Public mblnInCond2_Flag As Boolean
        Public mstrInCond2_Name As String = ""
        Public mlngInCond2_From As Long
        Public mlngInCond2_To As Long
        '出力
        Public mblnOutFlag As Boolean
        Public mlngOutCD As Long
        Public mstrOutNM As String = ""

        Private ReadOnly dgvList As New DataGridView
        Private ReadOnly pnlCond As New Panel
        ''' <summary>
        ''' Index 0 is unused. Indexes 1 and 2 are the two condition rows, laid out 30 pixels apart.
        ''' </summary>
        Private ReadOnly lblCond(2) As Label
        Private ReadOnly txtFrom(2) As TextBox
        Private ReadOnly txtTo(2) As TextBox

        Public Sub New()
            sub画面設定(Me, "マスター検索", True)
            Me.Size = New Size(460, 460)
            Me.KeyPreview = True

            sub一覧設定(dgvList, AddressOf sub選択)
            With dgvList
                .Dock = DockStyle.Fill
                .Columns.Add(New DataGridViewTextBoxColumn With {.Name = "CD", .DataPropertyName = "CD", .HeaderText = "コード", .Width = 100})
                .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns.Add(New DataGridViewTextBoxColumn With {.Name = "NM", .DataPropertyName = "NM", .HeaderText = "名称", .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
            End With

            pnlCond.Dock = DockStyle.Top
            For intI As Integer = 1 To 2
                lblCond(intI) = New Label With {.Location = New Point(8, 8 + (intI - 1) * 30), .Size = New Size(110, 22), .TextAlign = ContentAlignment.MiddleRight}
                txtFrom(intI) = New TextBox With {.Location = New Point(122, 6 + (intI - 1) * 30), .Width = 90, .TextAlign = HorizontalAlignment.Right}
                txtTo(intI) = New TextBox With {.Location = New Point(246, 6 + (intI - 1) * 30), .Width = 90, .TextAlign = HorizontalAlignment.Right}
                pnlCond.Controls.AddRange(New Control() {lblCond(intI), txtFrom(intI), _
                    New Label With {.Text = "～", .Location = New Point(216, 8 + (intI - 1) * 30), .Size = New Size(26, 22)}, txtTo(intI)})
            Next

            '一覧 (Fill) を先に追加し、上下のパネルを後から追加する (ドッキング順)
            Me.Controls.Add(dgvList)
            Me.Controls.Add(pnlCond)
            subボタン欄(Me, "選択", AddressOf sub選択, AddressOf subキャンセル)
        End Sub

        '表示の度に、その時の入力項目で一覧を作る
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Me.Visible Then Exit Sub

            ' Outputs are cleared before the list is built, so a leftover result from an earlier
            ' show can't leak into this one.
            mblnOutFlag = False
            mlngOutCD = 0
            mstrOutNM = ""

            Me.Text = fncマスター名() & "検索"
            lblCond(1).Text = mstrInCond1_Name
            lblCond(2).Text = mstrInCond2_Name
            txtFrom(1).Text = mlngInCond1_From.ToString : txtTo(1).Text = mlngInCond1_To.ToString
            txtFrom(2).Text = mlngInCond2_From.ToString : txtTo(2).Text = mlngInCond2_To.ToString
            For intI As Integer = 1 To 2
                Dim blnFlag As Boolean = If(intI = 1, mblnInCond1_Flag, mblnInCond1_Flag And mblnInCond2_Flag)
                lblCond(intI).Visible = blnFlag
                txtFrom(intI).Visible = blnFlag
                txtTo(intI).Visible = blnFlag
            Next
            ' Height 0 hides the whole condition area, 36 fits one row and 66 fits two.
            pnlCond.Height = If(mblnInCond1_Flag, If(mblnInCond2_Flag, 66, 36), 0)

            Call subList表示()
            Me.ActiveControl = dgvList
        End Sub

        Private Function fncマスター名() As String
            ' For master 13 with an unlisted sub value, and for unknown masters, the title falls
            ' back to "名称".
            Select Case mintInMaster
                Case 3 : Return "店舗"
                Case 5 : Return "分類"
                Case 8 : Return "仕入先"
                Case 9 : Return "メーカー"
                Case 14 : Return "担当者"
                Case 13
                    Select Case mintInMasterSub
                        Case 0 : Return "ブロック"
                        Case 3 : Return "季節"
                        Case 6 : Return "サイズ"
                        Case 8 : Return "カラー"
                    End Select
            End Select
            Return "名称"
        End Function

        Private Sub subList表示()
            Dim strTable As String
            Select Case mintInMaster
                Case 3 : strTable = "TENPO"
                Case 5 : strTable = "BUMON"
                Case 8 : strTable = "SIIRE"
                Case 9 : strTable = "MAKER"
                Case 14 : strTable = "TANTO"
                Case 13 : strTable = "SNAME"
                Case Else
                    dgvList.DataSource = Nothing
                    Exit Sub
            End Select

            ' The table name comes only from the fixed list above. Values are bound by name
            ' (BindByName), so the order of the Add calls need not match their order in the SQL.
            Dim strSQL As String = "select CD, NM from " & strTable & " where KAISYA = :KAISYA"
            Dim cmd As New OracleCommand With {.Connection = gobjCommDB.mcnnMate, .BindByName = True}
            cmd.Parameters.Add("KAISYA", mintInKaisya)
            If mintInMaster = 13 Then
                strSQL &= " and KUBN = :KUBN"
                cmd.Parameters.Add("KUBN", mintInMasterSub)
            End If
            ' Both conditions constrain CD, so together they give the overlap, e.g. 1-100 and
            ' 50-200 leave codes 50 to 100.
            If mlngInCond1_From <> 0 OrElse mlngInCond1_To <> 0 Then
                strSQL &= " and CD between :FROM1 and :TO1"
                cmd.Parameters.Add("FROM1", mlngInCond1_From)
                cmd.Parameters.Add("TO1", mlngInCond1_To)
            End If
            If mlngInCond2_From <> 0 OrElse mlngInCond2_To <> 0 Then
                strSQL &= " and CD between :FROM2 and :TO2"
                cmd.Parameters.Add("FROM2", mlngInCond2_From)
                cmd.Parameters.Add("TO2", mlngInCond2_To)
            End If
            cmd.CommandText = strSQL & " order by CD"
            ' fnc一覧読込 disposes cmd. On a read error the grid gets the rows read so far, which may
            ' be none.
            dgvList.DataSource = fnc一覧読込(cmd, strSQL)
        End Sub

        '条件行の範囲を読み直して再検索
        Private Sub sub再検索()
            Dim lngWork As Long
            ' Empty or non-numeric text becomes 0, so clearing both boxes of a row removes that
            ' condition on the next search.
            mlngInCond1_From = If(Long.TryParse(txtFrom(1).Text, lngWork), lngWork, 0)
            mlngInCond1_To = If(Long.TryParse(txtTo(1).Text, lngWork), lngWork, 0)
            ' Row 2's boxes are read only when its flag is set. Otherwise the existing condition 2
            ' values stay in force.
            If mblnInCond2_Flag Then
                mlngInCond2_From = If(Long.TryParse(txtFrom(2).Text, lngWork), lngWork, 0)
                mlngInCond2_To = If(Long.TryParse(txtTo(2).Text, lngWork), lngWork, 0)
            End If
            Call subList表示()
        End Sub

        Protected Overrides Sub sub選択()
            If dgvList.CurrentRow Is Nothing Then Exit Sub
            Dim drv As DataRowView = CType(dgvList.CurrentRow.DataBoundItem, DataRowView)
            ' Returns the highlighted row's code and name, with NM passed through fncStr, and
            ' marks the result valid before closing with OK.
            mlngOutCD = CLng(drv("CD"))
            mstrOutNM = fncStr(drv("NM"))
            mblnOutFlag = True
            sub閉じる(DialogResult.OK)
        End Sub

        Protected Overrides Sub subキャンセル()
            mblnOutFlag = False
            sub閉じる(DialogResult.Cancel)
        End Sub

        '条件行の Enter は再検索
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            ' Enter in a condition box reruns the search and moves focus to the list. Elsewhere,
            ' Enter falls through to frmPickBase and selects the current row.
            If keyData = Keys.Enter AndAlso TypeOf Me.ActiveControl Is TextBox Then
                Call sub再検索()
                dgvList.Focus()
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

    End Class

End Namespace
