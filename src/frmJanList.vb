'***********************************************************************************
' 品番の JAN 一覧
'   呼び出し側の表 (列 JAN, DKIN, UKIN, TEIKA, COLOR, SSIZE, ESDATE) を一覧表示し、
'   Enter・ダブルクリックで選んだ JAN を glngSelectedJan に返す (キャンセルは 0)。
'***********************************************************************************
Public Class frmJanList
    Inherits frmPickBase

    ''' <summary>
    ''' Set only when the form closes. It holds the chosen JAN, or 0 on cancel or when the row's JAN
    ''' is null.
    ''' </summary>
    Public glngSelectedJan As Long

    Private ReadOnly dgvList As New DataGridView

    Public Sub New(ByVal strHinban As String, ByVal dtbList As DataTable)
        sub画面設定(Me, "品番 " & strHinban & " の JAN 一覧", False)
        Me.Size = New Size(800, 400)

        ' Double-clicking a data row selects, the same as Enter through frmPickBase.ProcessCmdKey.
        sub一覧設定(dgvList, AddressOf sub選択)
        With dgvList
            .Dock = DockStyle.Fill
            ' Each entry is column name, header, width and format. A non-empty format also
            ' right-aligns the column, e.g. 原単価 shows up to two decimals and 売単価 none.
            For Each strCol() As String In New String()() { _
                    New String() {"JAN", "JAN", "140", ""}, New String() {"DKIN", "原単価", "100", "#,##0.##"}, _
                    New String() {"UKIN", "売単価", "100", "#,##0"}, New String() {"TEIKA", "定価", "100", "#,##0"}, _
                    New String() {"COLOR", "カラー", "110", ""}, New String() {"SSIZE", "サイズ", "100", ""}, New String() {"ESDATE", "最終仕入日", "110", ""}}
                Dim col As New DataGridViewTextBoxColumn With {.DataPropertyName = strCol(0), .HeaderText = strCol(1), .Width = CInt(strCol(2))}
                If strCol(3) <> "" Then
                    col.DefaultCellStyle.Format = strCol(3)
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End If
                .Columns.Add(col)
            Next
            ' Binds the caller's table. Only the columns defined above are shown, because the
            ' shared setup turns AutoGenerateColumns off.
            .DataSource = dtbList
        End With

        Me.Controls.Add(dgvList)
        subボタン欄(Me, "選択", AddressOf sub選択, AddressOf subキャンセル)
    End Sub

    Protected Overrides Sub sub選択()
        If dgvList.CurrentRow Is Nothing Then Exit Sub
        ' Reads JAN from the bound DataRowView rather than from a cell, so column order and
        ' formatting don't affect the value returned.
        Dim obj As Object = CType(dgvList.CurrentRow.DataBoundItem, DataRowView)("JAN")
        glngSelectedJan = If(IsDBNull(obj), 0, CLng(obj))
        sub閉じる(DialogResult.OK)
    End Sub

    Protected Overrides Sub subキャンセル()
        glngSelectedJan = 0
        sub閉じる(DialogResult.Cancel)
    End Sub

End Class
