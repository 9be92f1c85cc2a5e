'***********************************************************************************
' 品番の JAN 一覧
'   呼び出し側の表 (列 JAN, DKIN, UKIN, TEIKA, COLOR, SSIZE, ESDATE) を一覧表示し、
'   Enter・ダブルクリックで選んだ JAN を glngSelectedJan に返す (キャンセルは 0)。
'***********************************************************************************
Public Class frmJanList
    Inherits Form

    Public glngSelectedJan As Long

    Private ReadOnly dgvList As New DataGridView

    Public Sub New(ByVal strHinban As String, ByVal dtbList As DataTable)
        Me.Text = "品番 " & strHinban & " の JAN 一覧"
        Me.Font = New Font("ＭＳ ゴシック", 11.25!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.Size = New Size(800, 400)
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
            .DataSource = dtbList
        End With
        AddHandler dgvList.CellDoubleClick, Sub(s, e) If e.RowIndex >= 0 Then sub選択()

        Dim pnlButton As New Panel With {.Dock = DockStyle.Bottom, .Height = 44, .Width = Me.ClientSize.Width}
        Dim btnOK As New Button With {.Text = "選択", .Size = New Size(100, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Dim btnCancel As New Button With {.Text = "キャンセル", .Size = New Size(110, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        btnOK.Location = New Point(Me.ClientSize.Width - 224, 7)
        btnCancel.Location = New Point(Me.ClientSize.Width - 118, 7)
        AddHandler btnOK.Click, Sub() sub選択()
        AddHandler btnCancel.Click, Sub() subキャンセル()
        pnlButton.Controls.AddRange(New Control() {btnOK, btnCancel})

        Me.Controls.Add(dgvList)
        Me.Controls.Add(pnlButton)
    End Sub

    Private Sub sub選択()
        If dgvList.CurrentRow Is Nothing Then Exit Sub
        Dim obj As Object = CType(dgvList.CurrentRow.DataBoundItem, DataRowView)("JAN")
        glngSelectedJan = If(IsDBNull(obj), 0, CLng(obj))
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub subキャンセル()
        glngSelectedJan = 0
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
