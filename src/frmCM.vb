'***********************************************************************************
' タグコメント入力
'   txtCM1・txtCM2 にコメントコードを入力し (呼び出し側が表示前に設定)、名称を表 (列 CD・NM) から表示する。
'   右の一覧から Enter・ダブルクリックで選ぶと、最後に入力していた方のコードに入る。
'   確定で DialogResult.Yes、キャンセルで No。
'***********************************************************************************
Public Class frmCM
    Inherits frmPickBase

    ''' <summary>
    ''' These boxes are public so the caller can set the codes before showing the dialog and read
    ''' them after DialogResult.Yes.
    ''' </summary>
    Public txtCM1 As New TextBox
    Public txtCM2 As New TextBox

    Private ReadOnly mdtbCM As DataTable
    Private ReadOnly lblNM1 As New Label
    Private ReadOnly lblNM2 As New Label
    Private ReadOnly dgvList As New DataGridView
    ''' <summary>
    ''' Holds the code box that last had focus, starting at txtCM1, so a pick from the list goes to
    ''' the box the user was last in.
    ''' </summary>
    Private mtxt入力先 As TextBox

    Public Sub New(ByVal dtbCM As DataTable)
        mdtbCM = dtbCM
        mtxt入力先 = txtCM1

        sub画面設定(Me, "タグコメント", True)
        Me.ClientSize = New Size(700, 330)

        ' Each row holds the caption, the code box, its name label and the Y position, so both
        ' code rows share one layout.
        For Each objRow() As Object In New Object()() {New Object() {"コメント1:", txtCM1, lblNM1, 20}, New Object() {"コメント2:", txtCM2, lblNM2, 60}}
            Dim txt As TextBox = CType(objRow(1), TextBox)
            Dim lbl As Label = CType(objRow(2), Label)
            Dim intY As Integer = CInt(objRow(3))
            txt.Location = New Point(110, intY)
            txt.Width = 70
            txt.MaxLength = 4
            txt.TextAlign = HorizontalAlignment.Right
            lbl.Location = New Point(186, intY + 2)
            lbl.Size = New Size(170, 22)
            lbl.BorderStyle = BorderStyle.FixedSingle
            ' txt and lbl are local to each pass of the loop, so each lambda updates its own pair.
            ' Text set by the caller after construction also fires this handler and fills in the
            ' name.
            AddHandler txt.TextChanged, Sub() lbl.Text = fnc名称(txt.Text)
            AddHandler txt.Enter, Sub() mtxt入力先 = txt
            Me.Controls.Add(New Label With {.Text = CStr(objRow(0)), .Location = New Point(8, intY + 2), .Size = New Size(100, 22), .TextAlign = ContentAlignment.MiddleRight})
            Me.Controls.Add(txt)
            Me.Controls.Add(lbl)
        Next

        sub一覧設定(dgvList, AddressOf sub一覧から選択)
        With dgvList
            .Location = New Point(370, 10)
            .Size = New Size(320, 270)
            ' With TabStop off, Tab moves only between the code boxes and buttons; the list is
            ' reached by mouse.
            .TabStop = False
            .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "CD", .HeaderText = "コード", .Width = 70})
            .Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = "NM", .HeaderText = "コメント", .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
            ' The table must have CD and NM columns, because both the grid columns and fnc名称 read
            ' them by name.
            .DataSource = mdtbCM
        End With

        Dim btnOK As New Button With {.Text = "確定", .Size = New Size(100, 30), .Location = New Point(474, 290)}
        Dim btnCancel As New Button With {.Text = "キャンセル", .Size = New Size(110, 30), .Location = New Point(580, 290)}
        AddHandler btnOK.Click, Sub() sub確定()
        AddHandler btnCancel.Click, Sub() subキャンセル()
        Me.Controls.AddRange(New Control() {dgvList, btnOK, btnCancel})
        txtCM1.TabIndex = 0
        txtCM2.TabIndex = 1
    End Sub

    'コードの名称 (空白・0 は空、表に無ければ 未登録)
    Private Function fnc名称(ByVal strCD As String) As String
        Dim lngCD As Long
        ' Non-numeric input is blank or 未登録: "  " gives "", while "ab" gives 未登録.
        If Not Long.TryParse(strCD.Trim, lngCD) Then Return If(strCD.Trim = "", "", "未登録")
        ' Zero means no comment, so "0000" shows an empty name.
        If lngCD = 0 Then Return ""
        For Each dr As DataRow In mdtbCM.Rows
            ' Rows with a null CD are skipped, and the first row whose CD matches numerically
            ' wins, so "007" finds CD 7.
            If Not IsDBNull(dr("CD")) AndAlso CLng(dr("CD")) = lngCD Then Return fncStr(dr("NM")).Trim
        Next
        Return "未登録"
    End Function

    Private Sub sub一覧から選択()
        If dgvList.CurrentRow Is Nothing Then Exit Sub
        ' Writing Text fires TextChanged, which also refreshes the name label beside the box.
        mtxt入力先.Text = CType(dgvList.CurrentRow.DataBoundItem, DataRowView)("CD").ToString
        ' Focus goes back to the same box, so mtxt入力先 stays pointing at it for the next pick.
        mtxt入力先.Focus()
    End Sub

    Private Sub sub確定()
        sub閉じる(DialogResult.Yes)
    End Sub

    Protected Overrides Sub subキャンセル()
        sub閉じる(DialogResult.No)
    End Sub

    'Enter: 一覧では一覧から選択、コメント1 ではコメント2 へ、他は確定
    Protected Overrides Sub sub選択()
        If Me.ActiveControl Is dgvList Then
            Call sub一覧から選択()
        ElseIf Me.ActiveControl Is txtCM1 Then
            txtCM2.Focus()
        Else
            Call sub確定()
        End If
    End Sub

End Class
