' Handles the header controls and the MultiRow detail grid of a purchase-slip entry form. The
' header pickers for department, supplier and person in charge copy the chosen row's CD and NM
' from global DataTables into a code textbox and a name label, then move focus in a fixed order.
' The date fields open a calendar. Grid row i of mrsMeisai is mirrored in the global array
' gudtMeisai at element i + 1, so each handler that changes a cell also writes the array and then
' calls subTotal_Mrs(True) to redisplay totals. Master lookups from the Home key or a double-click
' go through fncShowMaster, which picks a search dialog by the current cell name and writes the
' chosen code back into the editing control; CellValidating then commits or rejects the row's
' values.
Imports GrapeCity.Win.MultiRow

Partial Public Class frmH0322MT
    Inherits System.Windows.Forms.Form

#Region " 変数定義 "

#End Region

#Region " コントロールイベント"

    ''' <summary>
    ''' 主任手当
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub txtTanto_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTanto.DoubleClick, lblTantoCD.Click
        ' 14 is the lookup category handed to fnc検索ByMasterGet; fncShowMaster makes the same call
        ' with other category values chosen per grid cell.
        Dim HeaderIndex As Integer = 14
        ' The handler also runs for a click on lblTantoCD, so this check keeps the label from
        ' opening the lookup while the code field is disabled.
        If txtTanto.Enabled = False Then Exit Sub

        ' A result of zero or more is the chosen code and becomes the field text; a negative
        ' result means nothing was chosen.
        Dim lngRet As Long = fnc検索ByMasterGet(HeaderIndex, lblTantoNM)
        If 0 <= lngRet Then
            txtTanto.Text = lngRet.ToString
            txtBiko.Focus()
        Else
            ' On no choice, the label is rebuilt from gdtbTANTO using the code still in txtTanto,
            ' so it matches that code whatever the dialog left in it.
            lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
            txtTanto.Focus()
        End If
        lblTantoNM.Refresh()

    End Sub

    '-------------------------------------
    '部門選択
    '------------------------------------
    Private Sub cboTenpo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDown
        ' DropDown widens the combo by the label's width and DropDownClosed subtracts the same
        ' width, so the pair must stay matched; if lblTenpoNM changed width while the list was
        ' open, the combo would not return to its old size.
        cboTenpo.Width += lblTenpoNM.Width '部門名表示の為変更

    End Sub
    '-------------------------
    '閉じた時
    '------------------------
    Private Sub cboTenpo_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDownClosed
        cboTenpo.Width -= (lblTenpoNM.Width) '部門名表示の為変更
        ' Focus moves to the supplier code on every close, whether or not a new item was picked.
        txtSiire.Focus()
    End Sub
    '-------------------------
    '変更された時に処理
    '+ 部門コードを表示する
    '------------------------
    Private Sub cboTenpo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.SelectionChangeCommitted

        ' SelectedIndex is used directly as a row index into gdtbTENPO, so the combo items must be
        ' in the same order as the table rows.
        txtTenpo.Text = gdtbTENPO.Rows.Item(cboTenpo.SelectedIndex).Item("CD").ToString()
        lblTenpoNM.Text = gdtbTENPO.Rows.Item(cboTenpo.SelectedIndex).Item("NM").ToString()
        ' Focus is also set here because a selection committed from the keyboard can arrive
        ' without the list ever opening.
        txtSiire.Focus()
    End Sub

    '-------------------------------------
    '仕入先選択
    '------------------------------------
    Private Sub cboSiire_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSiire.DropDown
        ' The same width pairing as the department combo, using lblSiireNM.
        cboSiire.Width += lblSiireNM.Width '部門名表示の為変更
    End Sub
    '-------------------------
    '閉じた時
    '------------------------
    Private Sub cboSiire_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSiire.DropDownClosed
        cboSiire.Width -= (lblSiireNM.Width) '部門名表示の為変更
        ' After the supplier list closes, focus goes on to the person-in-charge code.
        txtTanto.Focus()
    End Sub

    '-------------------------
    '変更された時に処理
    '+ 部門コードを表示する
    '------------------------
    Private Sub cboSiire_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSiire.SelectionChangeCommitted

        ' The row index again comes from the combo position, so gdtbSIIRE must hold rows in the
        ' combo's item order.
        txtSiire.Text = gdtbSIIRE.Rows(cboSiire.SelectedIndex).Item("CD").ToString
        lblSiireNM.Text = gdtbSIIRE.Rows(cboSiire.SelectedIndex).Item("NM").ToString

        'ファンDBから仕入先情報取得
        If fncGetSiireInfo(fncCheck_CInt(txtSiire.Text)) = False Then
            ' When fncGetSiireInfo returns False for the picked code, the name taken from the
            ' table is replaced with 未登録 and lblSOUGAKU is blanked; on True these labels are left
            ' as set above.
            lblSiireNM.Text = "未登録"
            lblSOUGAKU.Text = ""
        End If

    End Sub

    '-------------------------------------
    '主任手当
    '------------------------------------
    Private Sub cboTanto_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTanto.DropDown
        ' Widening and narrowing both use lblTantoNM's width, so they cancel out as long as that
        ' width stays fixed.
        cboTanto.Width += lblTantoNM.Width '部門名表示の為変更
    End Sub
    '-------------------------
    '閉じた時
    '------------------------
    Private Sub cboTanto_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTanto.DropDownClosed
        cboTanto.Width -= (lblTantoNM.Width) '主任名表示の為変更
        ' Closing the person list always sends focus to the remarks field.
        txtBiko.Focus()
    End Sub

    '-------------------------
    '変更された時に処理
    '+ 主任コードを表示する
    '------------------------
    Private Sub cboTanto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTanto.SelectionChangeCommitted
        ' gdtbTANTO is indexed by combo position here, and it is also the table
        ' txtTanto_DoubleClick uses to look up the name by code.
        txtTanto.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex).Item("CD").ToString
        lblTantoNM.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex).Item("NM").ToString
        txtBiko.Focus()
    End Sub


    ''' <summary>
    ''' 売上日付
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub txtSDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSDate.DoubleClick
        ' Only when subShowCalendar returns True does the handler go on to the delivery date;
        ' otherwise focus stays put.
        If subShowCalendar(sender, Me) = True Then
            ' With gbln開成商事 set, the delivery date is copied from the sales date, so both fields
            ' hold the same value.
            If gbln開成商事 = True Then
                txtDDate.Text = txtSDate.Text             '開成用（配達日なしなので・・）
            End If
            txtDDate.Focus()
        End If
    End Sub

    ''' <summary>
    ''' 売上日付ラベル
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub lblSDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSDate.Click
        ' The label is the sender here, so txtSDate is passed explicitly as the control that
        ' receives the date.
        If subShowCalendar(txtSDate, Me) = True Then
            If gbln開成商事 = True Then
                txtDDate.Text = txtSDate.Text             '開成用（配達日なしなので・・）
            End If
            txtDDate.Focus()
        End If
    End Sub

    ''' <summary>
    ''' 売上日付
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub txtSDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSDate.KeyDown
        ' The Home key gives the same calendar, copy and focus move as a double-click.
        If e.KeyCode = Keys.Home Then
            If subShowCalendar(sender, Me) = True Then
                If gbln開成商事 = True Then
                    txtDDate.Text = txtSDate.Text             '開成用（配達日なしなので・・）
                End If
                txtDDate.Focus()
            End If
        End If
        If e.KeyCode = Keys.Enter Then
            ' Focus passes through txtKaiseiDummy, whose Enter handler copies the date when
            ' gbln開成商事 is set and then forwards focus to txtDDate.
            Me.ActiveControl = txtKaiseiDummy
        End If
    End Sub

    ''' <summary>
    ''' Enter fires however the dummy receives focus, so any arrival copies the date when the flag
    ''' is set, and the dummy then hands focus on without keeping it.
    ''' </summary>
    Private Sub txtKaiseiDummy_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKaiseiDummy.Enter
        If gbln開成商事 = True Then
            txtDDate.Text = txtSDate.Text             '開成用（配達日なしなので・・）
        End If
        Me.ActiveControl = txtDDate
    End Sub

    ''' <summary>
    ''' 配達日付
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub txtDDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDDate.DoubleClick
        ' After a delivery date is picked, focus goes to the slip number field.
        If subShowCalendar(sender, Me) = True Then
            txtDenp.Focus()
        End If
    End Sub

    ''' <summary>
    ''' 配達日付ラベル
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub lblDDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDDate.Click
        ' As with the sales date label, the textbox is passed because the sender is the label.
        If subShowCalendar(txtDDate, Me) = True Then
            txtDenp.Focus()
        End If
    End Sub

    ''' <summary>
    ''' 配達日付
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub txtDDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDDate.KeyDown
        ' The Home key mirrors the double-click path for the delivery date.
        If e.KeyCode = Keys.Home Then
            If subShowCalendar(sender, Me) = True Then
                txtDenp.Focus()
            End If
        End If
    End Sub

#End Region

#Region " コントロールイベント(明細） "

    '''-------------------------------------------------------------------------------
    ''' <summary>
    '''     mrsMeisai セルのユーザークリック</summary>
    ''' <param name="sender">
    '''     イベント ソース。</param>
    ''' <param name="e">
    '''     イベント データを格納している CellEventArgs。</param>
    '''-------------------------------------------------------------------------------
    Private Sub mrsMeisai_CellContentClick(ByVal sender As Object, ByVal e As GrapeCity.Win.MultiRow.CellEventArgs) Handles mrsMeisai.CellContentClick

        ' RowIndex is zero-based while gudtMeisai is read at intIndex + 1, so grid row 0 maps to
        ' element 1.
        Dim intIndex As Integer = e.RowIndex

        If e.CellName = "CM" Then     '到着フォーカスをタグコメントの場合
            ' The comment dialog receives the gdtbCM table; the row's current codes are placed in
            ' its text boxes before it opens.
            Dim frmChild As New frmCM(gdtbCM)

            'Formにタグから得たコメントデータを渡す
            frmChild.txtCM1.Text = gudtMeisai(intIndex + 1).intCM1.ToString()
            frmChild.txtCM2.Text = gudtMeisai(intIndex + 1).intCM2.ToString()

            'フォームの表示
            'ShowDialogにすることで、閉じられるまで処理がとまる（モーダルダイアログ）
            'Showだと、ユーザーがどちらのフォームでも操作できる（モードレスダイアログ）
            frmChild.ShowDialog()

            'フォームで「はい」ボタンが押された時の処理
            If frmChild.DialogResult = System.Windows.Forms.DialogResult.Yes Then
                ' Only a Yes result writes the codes back; any other close leaves the array and
                ' the tooltip unchanged.
                gudtMeisai(intIndex + 1).intCM1 = fncCheck_CInt(frmChild.txtCM1.Text)
                gudtMeisai(intIndex + 1).intCM2 = fncCheck_CInt(frmChild.txtCM2.Text)

                '選択コメントをCellのツールチップに表示する
                Dim strToolTipText As String = String.Empty

                ' Codes of 0 or less count as no comment. For example, CM1 = 0 and CM2 = 5 give a
                ' tooltip that starts with a line break followed by CM2: and the name for 5.
                If gudtMeisai(intIndex + 1).intCM1 > 0 Then
                    strToolTipText &= "CM1:" & fncGetNM_MyTable(gdtbCM, gudtMeisai(intIndex + 1).intCM1)
                End If
                If gudtMeisai(intIndex + 1).intCM2 > 0 Then
                    strToolTipText &= vbCrLf & "CM2:" & fncGetNM_MyTable(gdtbCM, gudtMeisai(intIndex + 1).intCM2)
                End If
                ' With both codes at 0 the text is empty, which clears any earlier tooltip on the
                ' cell.
                mrsMeisai(intIndex, "CM").ToolTipText = strToolTipText
            End If

        ElseIf e.CellName = "chkDelete" Then     '削除マーク
            ' The mark is toggled by hand: a value of 0, or Nothing, which CInt turns into 0,
            ' becomes 1, and any other value becomes 0.
            If CInt(mrsMeisai(intIndex, "chkDelete").Value) = 0 Then
                mrsMeisai(intIndex, "chkDelete").Value = 1
                ' Each branch writes the array to match the grid before subTotal_Mrs(True)
                ' recomputes the totals with the mark applied.
                gudtMeisai(intIndex + 1).intchkDelete = 1       '配列にも反映
            Else
                mrsMeisai(intIndex, "chkDelete").Value = 0
                gudtMeisai(intIndex + 1).intchkDelete = 0       '配列にも反映
            End If
            '合計の表示
            subTotal_Mrs(True)
        End If

    End Sub

    '''-------------------------------------------------------------------------------
    ''' <summary>
    '''     mrsMeisai セルへのフォーカスの移動</summary>
    ''' <param name="sender">
    '''     イベント ソース。</param>
    ''' <param name="e">
    '''     イベント データを格納している CellEventArgs。</param>
    '''-------------------------------------------------------------------------------
    Private Sub mrsMeisai_CellEnter(ByVal sender As Object, ByVal e As GrapeCity.Win.MultiRow.CellEventArgs) Handles mrsMeisai.CellEnter

        Dim strMsg As String

        '-- 行の入り口チェック -----
        '明細最大数チェック
        mblnFlgMrsNG = False
        ' RowIndex is zero-based, so with gintMAX仕入伝票行 = 50 rows 0 to 49 are allowed, and entering
        ' row 50 shows the message and moves back one row.
        If gintMAX仕入伝票行 <= e.RowIndex Then
            strMsg = "登録は最大 " & gintMAX仕入伝票行 & "行までです。  追加出来ません。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Call SelectionActions.MoveToPreviousRow.Execute(mrsMeisai)
        End If

        ' mstrNextFocus is a one-shot redirect: the target cell is set in the same row and the
        ' field is cleared so that later entries are not redirected.
        If mstrNextFocus <> "" Then
            '次のフォーカスが指定されていたら指定のセルへフォーカスを移す
            mrsMeisai.CurrentCellPosition = New CellPosition(e.RowIndex, mstrNextFocus)
            mstrNextFocus = ""
        End If

        '-- セル毎のステータスバーへのメッセージ表示 -----
        'フォーカスのあたっているコントロールのタグによりステータスバーにメッセージを表示
        Select Case mrsMeisai.CurrentCell.Name
            ' The status message is chosen by the cell that is current after any redirect above
            ' and is shown by the cntsubFP_Disp call at the end.
            Case "CM"
                CntFP.mcntFPstrMsg = "タグのコメント文を登録します。"
            Case "JAN"
                CntFP.mcntFPstrMsg = "商品コードを入力して下さい。入力しない場合は自動付番されます。"
            Case "MAKER"
                CntFP.mcntFPstrMsg = "メーカーコードを入力して下さい。 Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ でブランド一覧"
            Case "HINBAN"
                CntFP.mcntFPstrMsg = "品番コードを入力して下さい。 Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で同一品番の一覧"
            Case "BUMON"
                CntFP.mcntFPstrMsg = "部門コードを入力して下さい。 Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で部門一覧"
            Case "JAN_NM"
                CntFP.mcntFPstrMsg = "商品名を入力して下さい。"
            Case "COLOR"
                ' The colour message follows gblnColorNameType, the same flag that makes
                ' fncShowMaster offer no list for name entry.
                If gblnColorNameType = True Then
                    CntFP.mcntFPstrMsg = "カラー名称を入力して下さい。"
                Else
                    CntFP.mcntFPstrMsg = "カラー番号を入力するか、shift ＋ ↑ ↓で 選択"
                End If
            Case "SIZE"
                If gblnSizeNameType = True Then
                    CntFP.mcntFPstrMsg = "サイズ名称を入力して下さい。"
                Else
                    CntFP.mcntFPstrMsg = "サイズ番号を入力するか、shift ＋ ↑ ↓で 選択"
                End If
            Case "TEIKA"
                CntFP.mcntFPstrMsg = "定価を入力して下さい。"
            Case "KOSU"
                CntFP.mcntFPstrMsg = "数量を入力して下さい。"
            Case "DKIN"
                CntFP.mcntFPstrMsg = "税抜の原単価を確認、入力して下さい。"
            Case "UKIN"
                CntFP.mcntFPstrMsg = "税抜の売単価を確認、入力して下さい。"
            Case "UKINS"
                CntFP.mcntFPstrMsg = "税込の売単価を確認、入力して下さい。"
            Case "KISETU"
                CntFP.mcntFPstrMsg = "季節コードを入力して下さい。 Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で一覧"
            Case "TAG"
                ' For cboKUBUN index 1 or 3, the row's label number and tag count are zeroed in
                ' the array and focus jumps to JAN on the next row, so the tag cell is passed
                ' over; the message below is still set.
                If cboKUBUN.SelectedIndex = 1 Or cboKUBUN.SelectedIndex = 3 Then
                    gudtMeisai(e.RowIndex + 1).intLABELNO = 0
                    gudtMeisai(e.RowIndex + 1).decTAGKOSU = 0
                    mrsMeisai.CurrentCellPosition = New CellPosition(e.RowIndex + 1, "JAN")
                End If
                CntFP.mcntFPstrMsg = "タグ種別コードを入力して下さい。 Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で一覧"
            Case "MAISU"
                CntFP.mcntFPstrMsg = "タグの印刷枚数を確認、入力して下さい。"
            Case "chkDelete"
                ' Only the wording changes with genmMode: in new mode the mark cancels the row,
                ' otherwise it deletes it.
                If genmMode = 処理Mode.新規 Then
                    CntFP.mcntFPstrMsg = "この行を取り消す（登録しない）場合、チェックして下さい"
                Else
                    CntFP.mcntFPstrMsg = "この行を削除する場合、チェックして下さい"
                End If

        End Select

        CntFP.cntsubFP_Disp(5)

    End Sub

#End Region

#Region " コントロールイベント(マスター参照ヘルプ） "

    '''*******************************************************************************
    ''' <summary>
    '''     キーダウンした時の処理を行う</summary>
    ''' <param name="sender">
    '''     イベント ソース。</param>
    ''' <param name="e">
    '''     イベント データを格納している EventArgs。</param>
    ''' <remarks>
    '''     Public subの親を変更する……subMain()</remarks>
    '''*******************************************************************************
    Private Sub EditingControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Without a current row none of the key actions has a row to work on.
        If (mrsMeisai.CurrentRow Is Nothing) Then
            Exit Sub
        End If

        Dim intIndex As Integer        '明細行数
        Dim objInput As Object          '入力キー
        ' The arrow keys have empty cases, so they fall through with no action and keep the grid's
        ' normal movement.
        Select Case e.KeyCode
                '-- 左方向キー………Skip
            Case Keys.Left
                '-- 右方向キー………Skip
            Case Keys.Right
                '-- 上方向キー………Skip
            Case Keys.Up
                '-- 下方向キー………Skip
            Case Keys.Down
                '-- プラスキー（テンキー含む）
            Case Keys.Oemplus, _
                 Keys.Add
                ' The plus key, on either keyboard, is acted on only in the JAN cell; in other
                ' cells it does nothing here.
                intIndex = mrsMeisai.CurrentRow.Index                       '明細行数

                If mrsMeisai.CurrentCell.Name = "JAN" Then          'JANセル(※1)
                    ' Only the JAN cell has a numeric editor, so its value is read here.
                    objInput = CType(sender, NumericUpDownEditingControl).Value '入力キー
                    ' Row 0 is never copied, because copying needs a previous row as its source.
                    If intIndex > 0 Then                           '更新の場合、１行目は追加行のコピー元
                        If gudtMeisai(intIndex + 1).decKOSU = 0 Then                   '数量 = 0(※2)
                            ' Example: on grid row 3 with quantity 0 and JAN 0, pressing plus
                            ' copies element 3 (grid row 2) into element 4, then clears quantity
                            ' and JAN, so the new line repeats the line above apart from those two
                            ' fields.
                            If CLng(objInput) = 0 Then              'JANコードが未入力の場合(※3)
                                '数量=未入力 かつ JAN=1件 の場合
                                gudtMeisai(intIndex + 1) = gudtMeisai(intIndex)
                                gudtMeisai(intIndex + 1).decKOSU = 0           '数量のクリア
                                gudtMeisai(intIndex + 1).lngJAN = 0            'JANクリア
                                ' The cleared JAN is written back to the editor so the cell
                                ' matches the array before focus moves to the next cell.
                                CType(sender, NumericUpDownEditingControl).Value = gudtMeisai(intIndex + 1).lngJAN
                                e.Handled = True
                                Call SelectionActions.MoveToNextCell.Execute(mrsMeisai)
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                '-- ホームキー
            Case Keys.Home
                ' Any result of zero or more counts as a value set, after which the row is copied
                ' to the array and totals are redisplayed.
                If fncShowMaster(sender, False) >= 0 Then
                    e.Handled = True
                    subDisp_MeisaiArray(mrsMeisai.CurrentRow.Index)             '取得した値を配列へ
                    subTotal_Mrs(True)                                          '合計表示
                End If
        End Select

    End Sub

    '''*******************************************************************************
    ''' <summary>
    '''     ダブルクリックした時の処理を行う</summary>
    ''' <param name="sender">
    '''     イベント ソース。</param>
    ''' <param name="e">
    '''     イベント データを格納している EventArgs。</param>
    ''' <remarks>
    '''     Public subの親を変更する……subMain()</remarks>
    '''*******************************************************************************
    Private Sub EditingControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        '-- キーデータ取得
        If fncShowMaster(sender, True) >= 0 Then
            ' This is the same follow-up as the Home key, but there is no key event to mark as
            ' handled.
            subDisp_MeisaiArray(mrsMeisai.CurrentRow.Index)             '取得した値を配列へ
            subTotal_Mrs(True)                                          '合計表示
        End If

    End Sub

    '''*******************************************************************************
    ''' <summary>
    '''     エディットテキストに値を設定する処理を行う</summary>
    ''' <param name="sender">
    '''     イベント ソース。</param>
    ''' <returns>
    '''      0    : Set OK
    '''     -1    : Set NG</returns>
    '''*******************************************************************************
    Private Function fncShowMaster(ByRef sender As Object, Optional ByVal blnDoubleClick As Boolean = False) As Integer
        ' Picks a lookup by the current cell name. JAN, HINBAN and TAG run their own dialogs and
        ' return from inside the Select; the other cells only set int区分 and fall through to the
        ' shared fnc検索ByMasterGet call at the end.
        Dim int区分 As Integer                                                     '区分
        Dim intIndex As Integer                                                    '明細行
        Dim intRtn As Integer                                                      '戻り
        '-- 初期化 -----
        Dim int戻り As Integer = -1
        ' With an empty grid there is no current row, so -1 is returned before CurrentRow is read.
        If mrsMeisai.RowCount <= 0 Then Return int戻り
        intIndex = mrsMeisai.CurrentRow.Index

        '-- JAN項目以外の場合 -----
        Select Case mrsMeisai.CurrentCell.Name

            ' The item search form is set up through its input fields before ShowDialog; the store
            ' filter comes from txtTenpo unless gintSyohnTenpoLock is 1, which sends 0.
            Case "JAN"  'SKUマスター
                With gFrmSyohn_Get
                    .mintInKaisya = gintIni会社
                    .mintInTenpo = fncCheck_CInt(txtTenpo.Text)
                    If gintSyohnTenpoLock = 1 Then
                        .mintInTenpo = 0                                           '「gintSyohnTenpoLock=1 全部表示」だったら 0:全部表示
                    End If
                    .mblnInColorNameType = gblnColorNameType
                    .mblnInSizeNameType = gblnSizeNameType
                    .mbln初期表示 = False                                         '商品検索画面 初期表示は「伝票明細」を指定(※1)
                    Call .ShowDialog()

                    '画面の再表示
                    Me.Refresh()
                    Me.ActiveControl = mrsMeisai
                    'F3のKEYPEEKイベントが抜けてくる前に来る？
                    If .mblnOutFlag = True Then
                        ' A picked code goes into the numeric editor and focus moves on with a
                        ' return of 0; if nothing was picked, -1 from initialization is returned.
                        CType(sender, NumericUpDownEditingControl).Value = .mlngOutCD      'エディットテキストに入力
                        Call SelectionActions.MoveToNextCell.Execute(mrsMeisai)
                        int戻り = 0
                    End If
                End With
                Return int戻り

            Case "MAKER"
                '-- ブランド一覧の場合 -----
                int区分 = 9
            Case "HINBAN"
                '-- 品番一覧の場合 -----
                With mrsMeisai
                    ' The HINBAN editor is read as a TextBox, and the row's maker code from the
                    ' array narrows the query along with the typed text.
                    Dim strCurrentCD As String = CType(sender, System.Windows.Forms.TextBox).Text
                    Dim intMAKER As Integer = gudtMeisai(.CurrentRow.Index + 1).intMAKER    '直前のブランドを追っている

                    Dim strSQL As String = MakeSQLJanList(strCurrentCD, intMAKER)
                    '’ ＳＱＬ文発行
                    Dim dtbList As New DataTable
                    ' A Long set to Nothing is 0, which the test below treats as nothing chosen.
                    Dim lng選択JANCD As Long = Nothing
                    ' With exactly one result row and the flag off, that row's JAN is taken
                    ' without a dialog; with more rows, or whenever gbln開成商事 is set, the list form
                    ' opens; with no rows nothing is chosen.
                    intRtn = gobjHACY.FncSQL_DataTable_EXEC(strSQL, dtbList)
                    If intRtn = 1 And Not gbln開成商事 Then       '開成商事の場合は一覧表示必須
                        lng選択JANCD = CType(dtbList.Rows(0)("JAN"), Long)

                    ElseIf intRtn > 0 Then

                        Dim frmList As New frmJanList(strCurrentCD, dtbList)
                        Call frmList.ShowDialog()

                        'フォームクローズ後の処理-----------
                        Me.Refresh()
                        Me.ActiveControl = mrsMeisai
                        'コントロール取込
                        If 0 < frmList.glngSelectedJan Then
                            lng選択JANCD = frmList.glngSelectedJan
                        End If
                    End If
                    'フォームクローズ後の処理-----------
                    If 0 < lng選択JANCD Then
                        ' The chosen JAN is written to the cell and then checked by fncCell_JAN. A
                        ' supplier mismatch returns -1 without a message here; any other error
                        ' text is shown unless mblnChk_Cancel is set, and also returns -1.
                        mrsMeisai.Item(intIndex, "JAN").Value = lng選択JANCD
                        Dim strErr As String = fncCell_JAN(intIndex, lng選択JANCD)
                        If strErr = gstrMsg仕入先不一致 Then
                            Return -1
                        ElseIf strErr <> String.Empty Then
                            'ワーニングメッセージ
                            If mblnChk_Cancel = False Then
                                MessageBox.Show(strErr, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                            Return -1
                        Else
                            'ワーニングクリア
                            If .Rows(intIndex).Cells(0).Style.BackColor = Color.Orange Then
                                ' An orange first cell marks an earlier warning on the row; a
                                ' clean result restores the row colour and clears the row's intERR
                                ' flag.
                                Call ChangeRowColor(intIndex, Color.GreenYellow)                                '行のカラー戻す
                                gudtMeisai(intIndex + 1).intERR = 0                                            'wエラーフラグ
                            End If
                        End If
                    Else
                        ' With nothing chosen, focus simply moves to the next cell.
                        Call SelectionActions.MoveToNextCell.Execute(mrsMeisai)
                    End If
                End With

                ' The return is 0 even when no JAN was chosen, so the Home and double-click
                ' callers still copy the row to the array and retotal.
                Return 0                '仕入先情報取得があるため、ここでリターン

            Case "BUMON"
                '-- 部門一覧の場合 -----
                int区分 = 5

            Case "COLOR"
                '-- カラー一覧の場合 ----- 
                If gblnColorNameType = True Then                                                 'カラー名称入力の場合(※1)
                    ' In name-entry mode there is no list to show, so -1 tells the caller that
                    ' nothing was set.
                    Return -1
                Else
                    int区分 = 138
                End If

            Case "SIZE"
                '-- サイズ一覧の場合 ----- 
                If gblnSizeNameType = True Then                                                 'サイズ名称入力の場合(※1)
                    Return -1
                Else
                    int区分 = 136
                End If

            Case "KISETU"
                '-- 季節一覧の場合 -----
                int区分 = 133

            Case "TAG"
                '-- タグ一覧の場合 -----
                frmLabelList.ShowDialog()

                'フォームクローズ後の処理-----------
                Me.Refresh()
                'コントロール取込
                If 0 < frmLabelList.gintOutLabel Then
                    ' Only a positive label number is written and followed by a move to the next
                    ' cell.
                    CType(sender, NumericUpDownEditingControl).Value = frmLabelList.gintOutLabel
                    Call SelectionActions.MoveToNextCell.Execute(mrsMeisai)
                End If
                ' The label number itself is returned, so a 0 still passes the callers' test of
                ' zero or more while a negative value does not.
                Return frmLabelList.gintOutLabel

            Case Else
                ' Cells with no lookup return -1, so the callers do nothing.
                Return -1

        End Select

        '-- V 参照ヘルプ処理 -----
        intRtn = fnc検索ByMasterGet(int区分, Nothing)
        '-- 戻りが正の場合…表示
        If 0 <= intRtn Then
            ' Shared path for the cells that set int区分: a non-negative code is written as text
            ' into the editor and focus moves on.
            CType(sender, Control).Text = intRtn.ToString                                              'エディットテキストに入力
            Call SelectionActions.MoveToNextCell.Execute(mrsMeisai)
        End If

        ' The raw code is returned, so callers treat any code of zero or more as success.
        Return intRtn

    End Function

#End Region

#Region " コントロールイベント(Validating) "

    '''-------------------------------------------------------------------------------
    ''' <summary>
    '''     セルの入力値を検証中</summary>
    ''' <param name="sender">
    '''     イベント ソース。</param>
    ''' <param name="e">
    '''     イベント データを格納している CellValidatingEventArgs。</param>
    '''-------------------------------------------------------------------------------
    Private Sub mrsMeisai_CellValidating(ByVal sender As Object, ByVal e As GrapeCity.Win.MultiRow.CellValidatingEventArgs) Handles mrsMeisai.CellValidating

        Dim intIndex As Integer                ' 明細行
        Dim intRtn As Integer                  ' Validating戻り

        '-- 入力値のチェック(行単位) --------------------------------------------
        intIndex = mrsMeisai.CurrentRow.Index
        ' fncCheckSet_MrsValue returns 0 when the value is acceptable and a non-zero code
        ' otherwise.
        intRtn = fncCheckSet_MrsValue(sender, e)

        If intRtn = 0 Then                             ' 0001 エラー無し
            ' The edit is committed before the array copy and the total, so the grid, gudtMeisai
            ' and the totals all reflect the same value.
            mrsMeisai.EndEdit()                         ' エディットテキストの確定
            subDisp_MeisaiArray(intIndex)              ' 取得した値を配列へ
            subTotal_Mrs(True)                          ' 合計表示
        Else
            ' When mblnChk_Cancel is True an error is let through: the focus move is not
            ' cancelled, the NG flag is not set, and the array is not updated.
            If mblnChk_Cancel = False Then              ' 0007 エラー有り
                e.Cancel = True                         ' フォーカス移動キャンセル
                If intRtn = 1 Then
                    ' Only result 1 first sends focus to txtGoukei; every error then returns focus
                    ' to the grid.
                    txtGoukei.Focus()
                End If
                mrsMeisai.Focus()                       ' 自グリッドへのフォーカス
                ' The flag stays True until the next CellEnter resets it to False.
                mblnFlgMrsNG = True
            End If
        End If

    End Sub

#End Region


End Class
