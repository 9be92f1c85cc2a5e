'***********************************************************************************
' 商品検索画面
'   会社 mintInKaisya、店舗 mintInTenpo の商品 (削除されていないもの) を JAN・商品名・品番・カラー・サイズで一覧表示する。
'   店舗は商品の読込と同じく fncSyohnTenpo で決める (gintSyohnTenpoLock なら店舗 0 の商品)。
'   カラー・サイズは名称入力 (mblnIn*NameType) なら名称、そうでなければ「コード : 名称」で表示。
'   一度作られ何度も表示されるので、表示の度に一覧を作り直す。
'***********************************************************************************
Imports Oracle.DataAccess.Client

Namespace FrmSyohn_Get

    ''' <summary>
    ''' Callers set the Public input fields before showing the form, and read mblnOutFlag and
    ''' mlngOutCD after it closes.
    ''' </summary>
    Public Class frmSyohn_Get
        Inherits frmPickBase

        '入力
        Public mintInKaisya As Integer
        ''' <summary>
        ''' The title shows this value as entered, while the query filters on
        ''' fncSyohnTenpo(mintInTenpo). With gintSyohnTenpoLock set, the title can read "店舗 5" while
        ''' the rows come from store 0.
        ''' </summary>
        Public mintInTenpo As Integer
        ''' <summary>
        ''' True shows the free-text COLOR column as the colour. False shows COLONO padded to four
        ''' places, followed by its SNAME name.
        ''' </summary>
        Public mblnInColorNameType As Boolean
        Public mblnInSizeNameType As Boolean
        Public mbln初期表示 As Boolean
        '出力
        Public mblnOutFlag As Boolean
        ''' <summary>
        ''' Holds the CD of the chosen row and is only meaningful when mblnOutFlag is True. It is
        ''' reset to 0 each time the form becomes visible.
        ''' </summary>
        Public mlngOutCD As Long

        ''' <summary>
        ''' The columns are bound by DataPropertyName, so the DataTable built in subList表示 must keep
        ''' CD, NM and HINBAN and add COLOR_DSP and SIZE_DSP.
        ''' </summary>
        Private ReadOnly dgvList As New DataGridView

        Public Sub New()
            sub画面設定(Me, "商品検索", False)
            Me.Size = New Size(860, 520)

            ' The same sub選択 handler used by the 選択 button is passed to the list setup, so picking
            ' from the list and pressing the button give the same result.
            sub一覧設定(dgvList, AddressOf sub選択)
            With dgvList
                .Dock = DockStyle.Fill
                ' The column headed JAN shows CD, the value that sub選択 later converts with CLng.
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "CD", .HeaderText = "JAN", .Width = 140})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "NM", .HeaderText = "商品名", .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "HINBAN", .HeaderText = "品番", .Width = 150})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "COLOR_DSP", .HeaderText = "カラー", .Width = 140})
                .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "SIZE_DSP", .HeaderText = "サイズ", .Width = 120})
            End With

            Me.Controls.Add(dgvList)
            subボタン欄(Me, "選択", AddressOf sub選択, AddressOf subキャンセル)
        End Sub

        '表示の度に一覧を作る
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            ' OnVisibleChanged also fires when the form is hidden, and the early exit keeps a
            ' closing form from running the query again.
            If Not Me.Visible Then Exit Sub
            ' The outputs are cleared before each showing so that a Cancel never returns the code
            ' from an earlier pick.
            mblnOutFlag = False
            mlngOutCD = 0
            Me.Text = "商品検索　" & If(mintInTenpo = 0, "（全店舗）", "（店舗 " & mintInTenpo.ToString & "）")
            Call subList表示()
            ' Focus goes to the grid so the user can move through the rows with the keyboard at
            ' once.
            Me.ActiveControl = dgvList
        End Sub

        Private Sub subList表示()
            Dim strSQL As String = _
                "select S.CD, S.NM, S.HINBAN, S.COLOR, S.SSIZE, S.COLONO, S.SIZENO, C.NM as COLONM, Z.NM as SIZENM" & _
                " from SYOHN S" & _
                " left join SNAME C on C.KAISYA = S.KAISYA and C.KUBN = 8 and C.CD = S.COLONO" & _
                " left join SNAME Z on Z.KAISYA = S.KAISYA and Z.KUBN = 6 and Z.CD = S.SIZENO" & _
                " where S.KAISYA = :KAISYA and S.TENPO = :TENPO and NVL(S.DELDATE, 0) = 0"
            ' BindByName makes :KAISYA and :TENPO match by name rather than by the order in which
            ' they were added.
            Dim cmd As New OracleCommand With {.Connection = gobjCommDB.mcnnMate, .BindByName = True}
            cmd.Parameters.Add("KAISYA", mintInKaisya)
            ' With gintSyohnTenpoLock nonzero, every store reads the shared store 0 products, for
            ' example mintInTenpo 5 becomes TENPO 0.
            cmd.Parameters.Add("TENPO", fncSyohnTenpo(mintInTenpo))
            ' The ORDER BY is added only to CommandText, and strSQL without it is passed
            ' separately to fnc一覧読込.
            cmd.CommandText = strSQL & " order by S.HINBAN, S.CD"
            Dim dtb As DataTable = fnc一覧読込(cmd, strSQL)

            '表示用のカラー・サイズ
            dtb.Columns.Add("COLOR_DSP", GetType(String))
            ' The display columns are added after loading because they are built in code from two
            ' or three joined columns.
            dtb.Columns.Add("SIZE_DSP", GetType(String))
            For Each dr As DataRow In dtb.Rows
                ' The left joins leave COLONM or SIZENM as DBNull when SNAME has no row, and
                ' fnc名称表示 turns these into "" through fncStr.
                dr("COLOR_DSP") = fnc名称表示(mblnInColorNameType, dr("COLOR"), dr("COLONO"), dr("COLONM"))
                dr("SIZE_DSP") = fnc名称表示(mblnInSizeNameType, dr("SSIZE"), dr("SIZENO"), dr("SIZENM"))
            Next
            dgvList.DataSource = dtb
        End Sub

        Private Function fnc名称表示(ByVal blnNameType As Boolean, ByVal objName As Object, ByVal objNo As Object, ByVal objNoName As Object) As String
            If blnNameType Then
                Return fncStr(objName).Trim
            End If
            ' For example, COLONO 12 with SNAME name "紺 " gives "  12 : 紺". A code with no SNAME
            ' row gives "  12 : ".
            Return fncInt(objNo).ToString.PadLeft(4) & " : " & fncStr(objNoName).Trim
        End Function

        Protected Overrides Sub sub選択()
            If dgvList.CurrentRow Is Nothing Then Exit Sub
            ' The DataSource is a DataTable, so each bound item is a DataRowView and CD can be
            ' read by column name.
            mlngOutCD = CLng(CType(dgvList.CurrentRow.DataBoundItem, DataRowView)("CD"))
            mblnOutFlag = True
            sub閉じる(DialogResult.OK)
        End Sub

        Protected Overrides Sub subキャンセル()
            mblnOutFlag = False
            sub閉じる(DialogResult.Cancel)
        End Sub

    End Class

End Namespace
