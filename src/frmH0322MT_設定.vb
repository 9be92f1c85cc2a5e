'***********************************************************************************
' 画面設定 (Alt+F5)
'   ヘッダ項目 2～12 (gudt項目) の 項目名・レベル・初期化・タブ順・タブ停止・フォーカス・新規値・ガイド・メモ を表で変更する。
'   変更があれば gudt項目 に書き戻して DialogResult.Yes、無ければ No (キャンセルは Cancel)。
'   XML への保存と画面への反映は呼び出し側が行う。
'***********************************************************************************
Public Class frmH0322MT_設定
    Inherits Form

    ''' <summary>
    ''' The grid edits dtbList through data binding, and rows can't be added or deleted, so the row
    ''' set stays the one built in the constructor.
    ''' </summary>
    Private ReadOnly dgvList As New DataGridView
    ''' <summary>
    ''' Holds one row per header item. Its NO column is the gudt項目 index that sub更新 writes back to.
    ''' </summary>
    Private ReadOnly dtbList As New DataTable

    ''' <summary>
    ''' Looked up by the same number as gudt項目 (a row's NO). It supplies the 項目 column text and the
    ''' prefix of validation messages. Entries 0 and 1 are blank.
    ''' </summary>
    Private Shared ReadOnly mstr項目() As String = {"", "", "区分", "委託仕入", "伝票印刷", "店舗", "仕入先", "備考", "担当者", "処理日付", "伝票日付", "伝票番号", "発注伝番"}

    Public Sub New()
        frmPickBase.sub画面設定(Me, "画面設定", False)
        Me.Size = New Size(1100, 470)

        With dtbList.Columns
            .Add("NO", GetType(Integer))
            .Add("KOMOKU", GetType(String))
            .Add("strName", GetType(String))
            .Add("intLevel", GetType(Integer))
            .Add("intInit", GetType(Integer))
            .Add("intIndex", GetType(Integer))
            .Add("intTabStop", GetType(Integer))
            .Add("intFocus", GetType(Integer))
            .Add("strNewSet", GetType(String))
            .Add("strMemo1", GetType(String))
            .Add("strMemo2", GetType(String))
        End With
        ' Copies each item from KeyCtrl.区分 through KeyCtrl.発注伝番. Null strings become "", and the
        ' name and new value are trimmed, the same way sub更新 normalises them before comparing.
        For intI As Integer = KeyCtrl.区分 To KeyCtrl.発注伝番
            With gudt項目(intI)
                dtbList.Rows.Add(intI, mstr項目(intI), If(.strName, "").Trim, .intLevel, .intInit, .intIndex, .intTabStop, .intFocus, _
                                 If(.strNewSet, "").Trim, If(.strMemo1, ""), If(.strMemo2, ""))
            End With
        Next
        ' Rows start Unchanged. The update compares against gudt項目 itself rather than against
        ' DataRow versions.
        dtbList.AcceptChanges()

        With dgvList
            .Dock = DockStyle.Fill
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .RowHeadersVisible = False
            .AutoGenerateColumns = False
            ' Editing starts only on a keystroke or F2, so Esc on a cell that isn't being edited
            ' reaches ProcessCmdKey and cancels the form.
            .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            For Each strCol() As String In New String()() { _
                    New String() {"NO", "No", "40"}, New String() {"KOMOKU", "項目", "90"}, New String() {"strName", "項目名", "120"}, _
                    New String() {"intLevel", "レベル", "70"}, New String() {"intInit", "初期化", "70"}, New String() {"intIndex", "タブ順", "70"}, _
                    New String() {"intTabStop", "タブ停止", "80"}, New String() {"intFocus", "フォーカス", "90"}, New String() {"strNewSet", "新規値", "80"}, _
                    New String() {"strMemo1", "ガイドメッセージ", "250"}, New String() {"strMemo2", "メモ", "120"}}
                ' Name and DataPropertyName are both the DataTable column name, so the
                ' Columns("...") lookups below and the row reads in sub更新 use the same keys.
                .Columns.Add(New DataGridViewTextBoxColumn With {.Name = strCol(0), .DataPropertyName = strCol(0), .HeaderText = strCol(1), .Width = CInt(strCol(2))})
            Next
            .Columns("NO").ReadOnly = True
            .Columns("KOMOKU").ReadOnly = True
            .Columns("strMemo1").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .DataSource = dtbList
        End With
        ' Raised for example when text typed into an Integer column such as レベル can't be
        ' converted. Cancel keeps the cell in edit until the user fixes it.
        AddHandler dgvList.DataError, Sub(s, e)
                                          MessageBox.Show("数字を入力して下さい。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                          e.Cancel = True
                                      End Sub

        Dim lblGuide As New Label With {.Dock = DockStyle.Top, .Height = 26, .TextAlign = ContentAlignment.MiddleLeft, _
            .Text = " レベル 0:非表示　タブ停止 0:停止しない　初期化・フォーカス 1以上:する　新規値: 区分は 0～3、委託仕入・伝票印刷は 0/1"}

        ' The Fill grid is added before the Top label and the bottom button panel, so it takes
        ' only the space they leave.
        Me.Controls.Add(dgvList)
        Me.Controls.Add(lblGuide)
        frmPickBase.subボタン欄(Me, "更新", AddressOf sub更新, AddressOf subキャンセル)
    End Sub

    Private Sub sub更新()
        ' EndEdit returns False when the current cell can't be committed, for example after
        ' DataError cancels, so the update stops and the user stays in the cell.
        If Not dgvList.EndEdit() Then Exit Sub
        ' Pushes the current row's pending edit into the DataTable, so the checks below read the
        ' typed values.
        Me.BindingContext(dtbList).EndCurrentEdit()

        '入力チェック (XML は 1 項目をカンマ区切りで持つのでカンマは不可。数字の項目は 0 以上)
        Dim strMsg As String = ""
        ' Checking stops at the first row with an error. Within a row, strMsg is overwritten, so
        ' the last failing check wins: a comma in 項目名 plus a negative レベル reports only the
        ' negative number.
        For Each dr As DataRow In dtbList.Rows
            Dim intNo As Integer = CInt(dr("NO"))
            For Each strCol As String In New String() {"strName", "strNewSet", "strMemo1", "strMemo2"}
                ' Cleared cells come back as DBNull. They are stored as "" or 0 in the row, so the
                ' conversions in the compare loop below can't fail on them.
                If IsDBNull(dr(strCol)) Then dr(strCol) = ""
                If dr(strCol).ToString.Contains(",") Then strMsg = mstr項目(intNo) & "：カンマ(,)は使えません。"
            Next
            For Each strCol As String In New String() {"intLevel", "intInit", "intIndex", "intTabStop", "intFocus"}
                If IsDBNull(dr(strCol)) Then dr(strCol) = 0
                If CInt(dr(strCol)) < 0 Then strMsg = mstr項目(intNo) & "：0 以上の数字を入力して下さい。"
            Next
            ' For example, 区分 " 2 " passes, while "4" or "x" fails. 委託仕入 and 伝票印刷 accept exactly
            ' "0" or "1" after trimming. Other items have no new-value rule.
            Dim strNew As String = dr("strNewSet").ToString.Trim
            Dim intNew As Integer
            Select Case intNo
                Case KeyCtrl.区分
                    If Not Integer.TryParse(strNew, intNew) OrElse intNew < 0 OrElse intNew > 3 Then strMsg = "区分の新規値は 0～3 です。"
                Case KeyCtrl.委託仕入, KeyCtrl.伝票印刷
                    If strNew <> "0" AndAlso strNew <> "1" Then strMsg = mstr項目(intNo) & "の新規値は 0 か 1 です。"
            End Select
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        Next

        ' Old values get the same normalisation as the new ones: Trim for name and new value,
        ' TrimEnd for memos, and null becomes "". So trailing spaces alone are not a change.
        Dim blnChange As Boolean = False
        For Each dr As DataRow In dtbList.Rows
            Dim udt As 項目 = gudt項目(CInt(dr("NO")))
            Dim udtNew As 項目
            udtNew.strName = dr("strName").ToString.Trim
            udtNew.intLevel = CInt(dr("intLevel"))
            udtNew.intInit = CInt(dr("intInit"))
            udtNew.intIndex = CInt(dr("intIndex"))
            udtNew.intTabStop = CInt(dr("intTabStop"))
            udtNew.intFocus = CInt(dr("intFocus"))
            udtNew.strNewSet = dr("strNewSet").ToString.Trim
            udtNew.strMemo1 = dr("strMemo1").ToString.TrimEnd
            udtNew.strMemo2 = dr("strMemo2").ToString.TrimEnd
            If udtNew.strName <> If(udt.strName, "").Trim OrElse udtNew.intLevel <> udt.intLevel OrElse udtNew.intInit <> udt.intInit _
               OrElse udtNew.intIndex <> udt.intIndex OrElse udtNew.intTabStop <> udt.intTabStop OrElse udtNew.intFocus <> udt.intFocus _
               OrElse udtNew.strNewSet <> If(udt.strNewSet, "").Trim OrElse udtNew.strMemo1 <> If(udt.strMemo1, "").TrimEnd _
               OrElse udtNew.strMemo2 <> If(udt.strMemo2, "").TrimEnd Then
                ' Only entries that differ are replaced. Unchanged items keep their gudt項目 value
                ' as it was.
                gudt項目(CInt(dr("NO"))) = udtNew
                blnChange = True
            End If
        Next

        ' If 更新 is pressed with no differences, the result is No rather than Yes, so the caller
        ' can skip saving and redrawing.
        Me.DialogResult = If(blnChange, DialogResult.Yes, DialogResult.No)
        Me.Close()
    End Sub

    Private Sub subキャンセル()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Esc closes the form only when no cell is being edited. While editing, the grid handles
        ' the key itself.
        If keyData = Keys.Escape AndAlso Not dgvList.IsCurrentCellInEditMode Then
            Call subキャンセル()
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

End Class
