' Handles the header of a slip-entry form: it turns comma-separated field definitions from the
' screen-definition XML into the gudt項目 slots 0–12, then uses slots 2–12 to show or hide header
' controls, set tab order, apply default values and pick the first focused control. mctrlKey is
' indexed by the same slot numbers, and each control's Tag holds its slot so the GotFocus handler
' can find its guide text. subXml_to_項目Data has to run before sub画面項目セット処理, subInit_KeyControl,
' subSetFocus_KeyControl and HeddaControl_GotFocus, because they all read the slots it fills. As
' fields are left, the code looks up store, supplier and staff names and checks the dates. Enter
' in txtDenp checks the header keys and, depending on genmMode, either opens the detail grid for a
' new slip or loads an existing one. mblnChk_Cancel is shared state: code sets it True while it
' changes values or focus, so the lock-date checks and fncGetNM skip their checks during that
' time.
Partial Public Class frmH0322MT
    Inherits System.Windows.Forms.Form
#Region "変数定義"
#Region "データ用変数定義 ***"

    ''' <summary>
    ''' Slots 0 and 1 get only a name (title and printer). Slots 2–12 each get a full
    ''' comma-separated record, so the slot numbers used here must match those in sub画面項目セット処理 and
    ''' subInit_KeyControl.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        '--------------------------------
        '項目データより定義情報の取得
        '--------------------------------
        gudt項目(0).strName = mXml画面定義.XmlTitle
        gudt項目(1).strName = mXml画面定義.XmlMyPrinter 'マイプリンタ
        '----------------------------------------
        'この変数には画面項目位置番号を記する
        '----------------------------------------
        Dim strData() As String
        ' Each definition must split into at least nine fields, with fields 1–5 numeric. For
        ' example "区分,1,0,1,1,0,0,memo,memo" yields level 1, init 0, tab index 1, tab stop 1,
        ' focus 0 and default "0". Fewer fields make the indexing in sub各項目定義変換処理 throw, and
        ' non-numeric fields make CInt throw.
        strData = Split(mXml画面定義.Xml区分, ",")
        sub各項目定義変換処理(strData, 2) '区分
        strData = Split(mXml画面定義.Xml委託仕入, ",")
        sub各項目定義変換処理(strData, 3) '委託仕入
        strData = Split(mXml画面定義.Xml伝票印刷, ",")
        sub各項目定義変換処理(strData, 4) '伝票印刷
        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, 5) '店舗
        strData = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strData, 6) '仕入先
        strData = Split(mXml画面定義.Xml備考, ",")
        sub各項目定義変換処理(strData, 7) '備考
        strData = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strData, 8) '担当者
        strData = Split(mXml画面定義.Xml処理日付, ",")
        sub各項目定義変換処理(strData, 9) '処理日付
        strData = Split(mXml画面定義.Xml伝票日付, ",")
        sub各項目定義変換処理(strData, 10) '伝票日付
        strData = Split(mXml画面定義.Xml伝票番号, ",")
        sub各項目定義変換処理(strData, 11) '伝票番号
        strData = Split(mXml画面定義.Xml発注伝番, ",")
        sub各項目定義変換処理(strData, 12) '発注伝番

    End Sub
    ''' <summary>
    ''' Field order as the rest of the form uses it: 0 caption; 1 level (&gt;0 shows the control); 2
    ''' init flag (&gt;0 reapplies the default on each init); 3 tab index; 4 tab stop (nonzero =
    ''' True); 5 focus flag (&gt;0 marks the start control); 6 default value; 7 guide message shown
    ''' on focus; 8 second memo.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        'XML各データを項目各データにセット
        With gudt項目(intI)
            .strName = strData(0)
            .intLevel = CInt(strData(1))
            .intInit = CInt(strData(2))
            .intIndex = CInt(strData(3))
            .intTabStop = CInt(strData(4))
            .intFocus = CInt(strData(5))
            ' The default is trimmed because subInit_KeyControl passes it straight to CInt or
            ' CBool, or writes it into a control.
            .strNewSet = strData(6).Trim()
            .strMemo1 = strData(7).Trim.TrimEnd()
            .strMemo2 = strData(8).TrimEnd()
        End With
    End Sub
#End Region

#Region "コントロール関連処理 ***"

    ''' <summary>
    ''' The checkboxes have no caption label, and only store, supplier and staff have a name label
    ''' beside the code box. Passing Nothing skips that label in subSet画面項目属性.
    ''' </summary>
    Private Sub sub画面項目セット処理()
        With Me
            Call subSet画面項目属性(2, .lbl区分, .cboKUBUN)
            Call subSet画面項目属性(3, Nothing, .chkItaku)
            Call subSet画面項目属性(4, Nothing, .chkPrint)
            Call subSet画面項目属性(5, .lblTenpoCD, .txtTenpo, .lblTenpoNM)
            Call subSet画面項目属性(6, .lblSiireCD, .txtSiire, .lblSiireNM)
            Call subSet画面項目属性(7, .lblBiko, .txtBiko, Nothing)
            Call subSet画面項目属性(8, .lblTantoCD, .txtTanto, .lblTantoNM)
            Call subSet画面項目属性(9, .lblSDate, .txtSDate)
            Call subSet画面項目属性(10, .lblDDate, .txtDDate)
            Call subSet画面項目属性(11, .lblDenp, .txtDenp)
            Call subSet画面項目属性(12, .lblH_Denp, .txtH_Denp)
        End With
    End Sub
    ''' <summary>
    ''' Everything is hidden first, and only a level above 0 makes it visible again. With level 0 or
    ''' less the controls stay hidden and keep their existing TabIndex and TabStop.
    ''' </summary>
    Private Sub subSet画面項目属性(ByVal intI As Integer, _
                                   ByVal lbl項目名 As Label, _
                                   ByVal NnsTxt As Control, _
                                   Optional ByVal lblコメント As Label = Nothing)
        If lbl項目名 IsNot Nothing Then
            lbl項目名.Visible = False
        End If
        NnsTxt.Visible = False
        If lblコメント IsNot Nothing Then
            lblコメント.Visible = False
        End If
        With gudt項目(intI)
            If .intLevel > 0 Then
                If lbl項目名 IsNot Nothing Then
                    lbl項目名.Visible = True
                End If
                NnsTxt.Visible = True
                If lbl項目名 IsNot Nothing Then
                    lbl項目名.Text = Trim$(.strName)
                End If
                NnsTxt.TabIndex = .intIndex
                ' CBool turns any nonzero tab-stop value into True, and only 0 into False.
                NnsTxt.TabStop = CBool(.intTabStop)
                If lblコメント IsNot Nothing Then
                    lblコメント.Visible = True
                End If
                ' Slot 6 is the supplier. Its visibility also reveals lblSOUGAKU, the
                ' tax-inclusive marker that fncGetSiireInfo fills.
                If intI = 6 Then
                    lblSOUGAKU.Visible = True
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Indices 1 and 3 get red highlighting and disable txtH_Denp. Index 0 re-enables it. Index 2
    ''' only restores the normal colours and leaves txtH_Denp enabled or disabled as it was.
    ''' </summary>
    Private Sub cboKUBUN_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboKUBUN.SelectedIndexChanged
        If cboKUBUN.SelectedIndex = 1 OrElse cboKUBUN.SelectedIndex = 3 Then
            cboKUBUN.ForeColor = Color.White
            cboKUBUN.BackColor = Color.Red
            txtH_Denp.Enabled = False
        Else
            cboKUBUN.ForeColor = Color.Black
            cboKUBUN.BackColor = Color.White
            If cboKUBUN.SelectedIndex = 0 Then
                txtH_Denp.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to the next tab-stop control, searching nested children and wrapping past the
    ''' last one, so these non-text controls step like the text boxes.
    ''' </summary>
    Private Sub subNextCtrl_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) _
                         Handles cboKUBUN.KeyDown, _
                                 chkItaku.KeyDown, _
                                 chkPrint.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call SelectNextControl(ActiveControl, True, True, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Only Enter is handled. A blank value or "0" means there is no order slip to load, so focus
    ''' skips to the store code, or to the supplier when the store box is disabled.
    ''' </summary>
    Private Sub txtH_Denp_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) _
                             Handles txtH_Denp.KeyDown
        '----------------------------------
        'イベントではエラーメッセージ抑制
        '----------------------------------
        Dim strMSG As String = "" '初期値は 値異常なし mclsMsgControl.COMP = True = 値異常無し
        Dim int戻り値 As Integer = 0
        If e.KeyCode <> Keys.Enter Then Exit Sub

        ' A non-empty value is looked up together with the current store code, and the screen is
        ' filled only when fncGet_1発注伝票 reports success.
        If txtH_Denp.Text = "" OrElse txtH_Denp.Text = "0" Then
            '返品区分入力でない場合
            If txtTenpo.Enabled Then
                '店舗入力にフォーカスセット
                txtTenpo.Focus()
            Else
                txtSiire.Focus()
            End If
            Exit Sub
        End If

        '返品発注伝票検索用キー項目 チェック
        If fncGet_1発注伝票(int戻り値, fncCheck_CInt(txtTenpo.Text)) Then
            '--- 画面表示
            subDisp_1発注伝票()
        End If
    End Sub
    Private Sub txtDenp_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) _
                            Handles txtDenp.KeyDown
        '----------------------------------
        'イベントではエラーメッセージ抑制
        '----------------------------------
        Dim strMSG As String = "" '初期値は 値異常なし mclsMsgControl.COMP = True = 値異常無し

        If e.KeyCode <> Keys.Enter Then Exit Sub

        ' A blank slip number is given the next sequence value unless the global flag in this
        ' condition is True. In that case the blank stays and fncCheck_HeddaKeyValue reports the
        ' missing slip number.
        If txtDenp.Text = "" And gbln開成商事 = False Then
            '新規
            gobjCommDB.pfcGetSirtzSEQ_999()
            txtDenp.Text = gobjCommDB.mintSirtzSEQ_999.ToString
            txtDenp.Refresh()
        End If

        '------------------------------
        '伝票検索用キー項目 チェック
        '------------------------------
        If fncCheck_HeddaKeyValue() = False Then Exit Sub

        '------------------------------------------------------------------------------
        '仕入伝票の存在チェック（同一伝票が発見された場合は、更新対象FUNCTION使用）
        '------------------------------------------------------------------------------
        If genmMode = 処理Mode.新規 AndAlso 0 < fncGetDenpCount(True) Then
            strMSG = "既にこの伝票はあります。 処理を中止します。"
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        '------------------------------
        '同一伝票のレコード無し
        '  新規登録処理
        '------------------------------
        txtUnsou.Enabled = True
        ' Tax entry is allowed only when the supplier's tax division is above 0 and lblSOUGAKU is
        ' blank, which means not tax-inclusive. fncGetSiireInfo applies the same rule.
        If 0 < gintTAXKUBN And lblSOUGAKU.Text = "" Then
            txtTAX.Enabled = True
        Else
            txtTAX.Enabled = False
        End If

        Select Case genmMode
            Case 処理Mode.新規

                Call sub処理区分Fkey設定(genmMode)

                ' Once detail entry starts in new mode, the key fields (kind, store, supplier,
                ' consignment) are locked so the slip key cannot change under the detail rows.
                With Me
                    .cboKUBUN.Enabled = False
                    ''問い合わせ時主キーのため
                    .txtTenpo.Enabled = False
                    .cboTenpo.Enabled = False
                    ''問い合わせ時主キーのため
                    .txtSiire.Enabled = False
                    .cboSiire.Enabled = False
                    .chkItaku.Enabled = False
                End With
                ' An empty grid gets one row. mblnChk_Cancel stays True while the row is added and
                ' the cursor is placed, so checks gated on it are skipped. gintTabOrder 1 starts
                ' in the MAKER cell; any other value starts in the first cell.
                If mrsMeisai.RowCount = 0 Then
                    mblnChk_Cancel = True
                    mrsMeisai.RowCount = 1

                    If gintTabOrder = 1 Then
                        mrsMeisai.CurrentCellPosition = New GrapeCity.Win.MultiRow.CellPosition(0, "MAKER")
                    Else
                        GrapeCity.Win.MultiRow.SelectionActions.MoveToFirstCell.Execute(mrsMeisai)
                    End If
                End If
                mblnChk_Cancel = False
                mrsMeisai.Focus()

            ' With an empty grid, the slip is read and shown. If rows are already present the slip
            ' is already loaded, so only focus moves.
            Case 処理Mode.変更, 処理Mode.削除
                If mrsMeisai.RowCount = 0 Then
                    If fncGet_1仕入伝票(gbln開成商事) Then
                        Call sub表示_1仕入伝票()
                    End If
                Else
                    Call mrsMeisai.Focus()
                End If

        End Select
    End Sub

#End Region

#Region "店舗コード関連処理 ***"
    Private Sub txtTenpo_Validated(sender As Object, e As System.EventArgs) _
                           Handles txtTenpo.Validated
        ' Shows whatever fncGetNM_MyTable returns for the code. Elsewhere the return "未登録" is
        ' treated as not registered.
        lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
        lblTenpoNM.Refresh()
    End Sub

#End Region

#Region "仕入先コード関連処理 ***"
    Private Sub txtSiire_Validated(sender As Object, e As System.EventArgs) _
                             Handles txtSiire.Validated

        ' On success fncGetSiireInfo has already filled the name. On failure the name reads 未登録
        ' and the tax-inclusive marker is cleared.
        If fncGetSiireInfo(fncCheck_CInt(txtSiire.Text)) = False Then
            lblSiireNM.Text = "未登録"
            lblSOUGAKU.Text = ""
        End If
    End Sub
#End Region

#Region "担当者関連処理 ***"
    Private Sub txtTanto_Validated(sender As Object, e As System.EventArgs) _
                            Handles txtTanto.Validated
        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
        lblTantoNM.Refresh()
    End Sub

#End Region

#Region "処理日付 ***"

    Private Sub txtSDate_Validated(sender As Object, e As System.EventArgs) _
            Handles txtSDate.Validated
        ' A lock-date rejection sends focus back, and the range warning below still runs.
        If CheckLockSDate() Then
            txtSDate.Focus()
        End If

        ' A range of N months warns when the date is more than N months before or after today. For
        ' example, with N = 2 a date three months back triggers the message. It is only a warning:
        ' the value is kept.
        If gintCheckSDATE > 0 Then '0:なしの時はチェックしない
            '処理日付
            If IsDate(txtSDate.Text) = True Then
                '処理日付 前月gintCheckSDATEヶ月分チェック
                Dim dtm前 As Date = Today.AddMonths(-1 * gintCheckSDATE)
                Dim dtm後 As Date = Today.AddMonths(gintCheckSDATE)
                Dim dtm処理日付 As Date = CDate(txtSDate.Text)
                If dtm処理日付 < dtm前 Or dtm後 < dtm処理日付 Then
                    ' StrConv Wide shows the month count in full-width digits to match the
                    ' surrounding text.
                    Dim str As String = "入力の処理日付が本日より " & StrConv(gintCheckSDATE.ToString, VbStrConv.Wide) & _
                    "ヶ月以上違います" & vbCrLf & vbCrLf & _
                    "                ご確認ください"
                    MessageBox.Show(str, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The date text is read as an integer and compared with gintLockDate, which Format shows as
    ''' 0000/00/00. The check runs only when lock dates are enabled for this field, gintLockDate is
    ''' positive and mblnChk_Cancel is False. True means the entry is rejected.
    ''' </summary>
    Private Function CheckLockSDate() As Boolean
        If gblnEnableLockDate_SDate And 0 < gintLockDate AndAlso fncCheck_CInt(txtSDate.Text) <= gintLockDate AndAlso Not mblnChk_Cancel Then
            Dim str As String = "仕入ロック日 " & Format(gintLockDate, "0000/00/00") & " 以前は入力出来ません"
            MessageBox.Show(str, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return True
        End If
        Return False
    End Function
#End Region

#Region "伝票日付 ***"

    Private Sub txtDDate_Validated(sender As Object, e As System.EventArgs) _
            Handles txtDDate.Validated
        If CheckLockDDate() Then
            txtDDate.Focus()
        End If

        If gintCheckDDATE > 0 Then '0:なしの時はチェックしない
            '伝票日付
            If IsDate(txtDDate.Text) = True Then
                '伝票日付 前月gintCheckDDATEヶ月分チェック
                Dim dtm前 As Date = Today.AddMonths(-1 * gintCheckDDATE)
                Dim dtm後 As Date = Today.AddMonths(gintCheckDDATE)
                Dim dtm伝票日付 As Date = CDate(txtDDate.Text)
                If dtm伝票日付 < dtm前 Or dtm後 < dtm伝票日付 Then
                    Dim str As String = "入力の伝票日付が本日より " & StrConv(gintCheckDDATE.ToString, VbStrConv.Wide) & _
                    "ヶ月以上違います" & vbCrLf & vbCrLf & _
                    "                ご確認ください"
                    MessageBox.Show(str, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            End If
        End If
    End Sub

    Private Function CheckLockDDate() As Boolean
        ' Same rule as CheckLockSDate, but it has its own enable flag, so the slip date can be
        ' locked independently of the processing date.
        If gblnEnableLockDate_DDate And 0 < gintLockDate AndAlso fncCheck_CInt(txtDDate.Text) <= gintLockDate AndAlso Not mblnChk_Cancel Then
            Dim str As String = "仕入ロック日 " & Format(gintLockDate, "0000/00/00") & " 以前は入力出来ません"
            MessageBox.Show(str, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return True
        End If
        Return False
    End Function
#End Region

#End Region

#Region "ローカル関数 ***"
    ''' <summary>
    ''' Sends a one-element request (company, supplier code) to fnc仕入先_get. On success it copies the
    ''' name, tax-inclusive flag, tax, ordering and rounding settings into the globals that later
    ''' pricing reads. On failure those globals keep the previous supplier's values.
    ''' </summary>
    Private Function fncGetSiireInfo(ByVal intSiire As Integer) As Boolean
        Dim blnOK As Boolean = False
        Dim strMSG As String = ""
        Dim strEmpty As String = ""

        gobjSiire.mudtSIIRE = New clsSIIRE.mclsSIIRE.Data(0) {}
        gobjSiire.mudtSIIRE(0).mintKAISYA = gintIni会社
        gobjSiire.mudtSIIRE(0).mintCD = intSiire
        blnOK = gobjSiire.fnc仕入先_get()

        If blnOK Then
            '------------------------------------------------------------------------
            lblSiireNM.Text = gobjSiire.mudtSIIRE(0).mstrNM.TrimEnd
            lblSOUGAKU.Text = ""
            ' Only mintSOUGAKU = 1 marks the supplier tax-inclusive. A non-empty marker then keeps
            ' txtTAX disabled below.
            If gobjSiire.mudtSIIRE(0).mintSOUGAKU = 1 Then lblSOUGAKU.Text = "内税"
            gintTAXKUBN = gobjSiire.mudtSIIRE(0).mintTAXKUBN
            gintTAXCOMP = gobjSiire.mudtSIIRE(0).mintTAXCOMP
            gint発注区分 = gobjSiire.mudtSIIRE(0).mintHAKUBN '0:SP発注 1:EOS発注
            gint発注方法 = gobjSiire.mudtSIIRE(0).mintHAHOU  '1:Ｆ 2:FAX 3:ｵﾝﾗｲﾝ
            gintRound原価 = gobjSiire.mudtSIIRE(0).mintDKEI_COMP    '0:四捨五入 1:切上げ 2:切捨て
            gintRound売価 = gobjSiire.mudtSIIRE(0).mintUKEI_COMP    '0:四捨五入 1:切上げ 2:切捨て
        End If

        If 0 < gintTAXKUBN And lblSOUGAKU.Text = "" Then
            txtTAX.Enabled = True
        Else
            txtTAX.Enabled = False
        End If

        lblSiireNM.Refresh()
        lblSOUGAKU.Refresh()

        Return blnOK
    End Function

    ''' <summary>
    ''' Returns 1 when found (strNM set), -1 when unregistered, and 0 when checking is skipped or
    ''' the box is empty. mblnERR_On reports the error state to the caller.
    ''' </summary>
    Private Function fncGetNM(ByVal bln未登録_許可 As Boolean, ByVal sender As Object, _
                              ByRef strNM As String, ByVal dtb As DataTable) As Integer
        Dim intRet As Integer
        Dim objValue As Object
        Dim strName As String
        Dim txt As WelvolorTextBox.WelvolorTextBox = CType(sender, WelvolorTextBox.WelvolorTextBox)
        strName = ""
        intRet = 0
        ' Starts True, so the skipped and empty paths both leave the error flag set.
        mblnERR_On = True
        If mblnChk_Cancel Or txt.WelvolorErrValue Then
            'チェックしない
        ElseIf txt.Text = "" Then
            txt.Focus()
            mblnERR_On = True
        Else
            objValue = txt.Text
            strName = fncGetNM_MyTable(dtb, objValue)
            If strName <> "未登録" Then
                txt.Text = objValue.ToString
                mblnERR_On = False
                strNM = strName
                intRet = 1
            Else
                intRet = -1
                ' When unregistered codes are allowed, the result is still -1, but the error flag
                ' clears and focus is not pulled back.
                If bln未登録_許可 Then
                    mblnERR_On = False
                Else
                    txt.SelectAll()
                    txt.Focus()
                    mblnERR_On = True
                End If
            End If
        End If
        ' The cancel flag is cleared on every exit, so one True setting suppresses only a single
        ' call.
        mblnChk_Cancel = False
        Return intRet
    End Function

    ''' <summary>
    ''' A slot is reset when its init flag is above 0 or when bln初期化 forces a full reset.
    ''' mblnChk_Cancel is held True so that the lock-date checks and fncGetNM skip checking while
    ''' the values change.
    ''' </summary>
    Private Sub subInit_KeyControl(ByVal bln初期化 As Boolean)
        For intI As Integer = 2 To 12
            If 0 < gudt項目(intI).intInit Or bln初期化 Then
                mblnChk_Cancel = True
                Select Case intI
                    Case 2
                        cboKUBUN.SelectedIndex = CInt(gudt項目(intI).strNewSet)
                    Case 3
                        ' A checkbox is ticked only when its default is nonzero and it is visible,
                        ' so a hidden checkbox is always left unticked.
                        chkItaku.Checked = CBool(gudt項目(intI).strNewSet) And chkItaku.Visible
                    Case 4
                        chkPrint.Checked = CBool(gudt項目(intI).strNewSet) And chkPrint.Visible
                    Case 5
                        ' A processing-store value of 99999 falls back to gintIni店舗. Either way
                        ' the store name label is filled from the store table.
                        If gintIni処理店舗 <> 99999 Then
                            mctrlKey(intI).Text = gintIni処理店舗.ToString
                            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
                        Else
                            mctrlKey(intI).Text = gintIni店舗.ToString
                            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)
                        End If
                    Case 6
                        mctrlKey(intI).Text = gudt項目(intI).strNewSet
                        lblSiireNM.Text = ""
                        lblSOUGAKU.Text = ""
                    Case 8
                        mctrlKey(intI).Text = glngIni担当者.ToString
                        lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, glngIni担当者)
                    ' For both date slots, a default of 0 leaves the box blank and any other
                    ' number puts in today's date.
                    Case 9, 10
                        If 0 = fncCheck_CInt(gudt項目(intI).strNewSet) Then
                            mctrlKey(intI).Text = ""
                        Else
                            mctrlKey(intI).Text = Format(Today, "yyyy/MM/dd")
                        End If
                    ' Slots 7, 11 and 12 take the default text as it is.
                    Case Else
                        mctrlKey(intI).Text = gudt項目(intI).strNewSet
                End Select
            End If
        Next
        mblnChk_Cancel = False
    End Sub

    ''' <summary>
    ''' Focus goes to the first slot from 2 to 12 with a focus flag above 0. If that control is
    ''' disabled it goes to the supplier box (slot 6), and with no flagged slot it goes to slot 2.
    ''' The cancel flag covers the Focus calls.
    ''' </summary>
    Private Sub subSetFocus_KeyControl()
        mblnChk_Cancel = True
        For intI As Integer = 2 To 12
            If 0 < gudt項目(intI).intFocus Then
                If mctrlKey(intI).Enabled Then
                    mctrlKey(intI).Focus()
                Else
                    mctrlKey(6).Focus()
                End If
                mblnChk_Cancel = False
                Exit Sub
            End If
        Next
        mctrlKey(2).Focus()
        mblnChk_Cancel = False
    End Sub

    ''' <summary>
    ''' The first pass stops at the first empty slot from 5 to 12, skipping 7. Slot 12 has no
    ''' message case, so an empty value there does not fail this check.
    ''' </summary>
    Private Function fncCheck_HeddaKeyValue() As Boolean
        Dim intI As Integer
        Dim strMSG As String = ""
        intI = 5
        For intI = 5 To 12
            If intI <> 7 AndAlso mctrlKey(intI).Text = "" Then
                Select Case intI
                    Case 5
                        strMSG = "店舗番号の入力がありません"
                    Case 6
                        strMSG = "仕入先の入力がありません"
                    Case 7
                    Case 8
                        strMSG = "担当者の入力がありません"
                    Case 9
                        strMSG = "処理日の入力がありません"
                    Case 10
                        strMSG = "伝票日付の入力がありません"
                    Case 11
                        strMSG = "伝票番号の入力がありません"
                End Select
                Exit For
            End If
        Next
        If strMSG <> "" Then
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            mctrlKey(intI).Focus()
            Return False
        End If

        ' Master lookups run store, then supplier, then staff, and later lookups run only while no
        ' message is set. The three-digit supplier rules for gintJan1Type 1 and 3 set their
        ' message regardless. For example, supplier 1000 gives the digit message and focuses slot
        ' 6 even after a store error.
        If "未登録" = fncGetNM_MyTable(gdtbTENPO, CInt(txtTenpo.Text)) Then
            strMSG = "店舗番号の登録がありません"
            intI = 5
        End If
        If strMSG = "" AndAlso "未登録" = fncGetNM_MyTable(gdtbSIIRE, CInt(txtSiire.Text)) Then
            strMSG = "仕入先の登録がありません"
            intI = 6
        End If
        If gintJan1Type = 1 AndAlso Val(txtSiire.Text) > 999 Then
            strMSG = "仕入先は ３桁 までです"
            intI = 6
        End If
        If gintJan1Type = 3 AndAlso Val(txtSiire.Text) > 999 Then
            strMSG = "仕入先は ３桁 までです"
            intI = 6
        End If
        If strMSG = "" AndAlso "未登録" = fncGetNM_MyTable(gdtbTANTO, CInt(txtTanto.Text)) Then
            strMSG = "担当者番号の登録がありません"
            intI = 8
        End If
        If strMSG <> "" Then
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            mctrlKey(intI).Focus()
            Return False
        End If

        ' A slip number of 0 fails silently, with no message.
        If CInt(mctrlKey(11).Text.Trim) = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False when the other name label, not the one passed in, is red. Passing lblTenpoNM
    ''' ignores the store label's colour and checks only the supplier label.
    ''' </summary>
    Private Function fncCheckHeddaRed(ByVal lbl As Label) As Boolean
        If Not lbl.Name = "lblTenpoNM" And lblTenpoNM.BackColor = Color.Red Then
            Return False
        End If
        If Not lbl.Name = "lblSiireNM" And lblSiireNM.BackColor = Color.Red Then
            Return False
        End If
        Return True
    End Function
#End Region

#Region "ヘッダ入力イベント ***"
    Private Sub HeddaControl_GotFocus(sender As Object, e As System.EventArgs) _
                    Handles txtBiko.GotFocus, _
                            txtSDate.GotFocus, _
                            txtDenp.GotFocus, _
                            txtDDate.GotFocus, _
                            txtTenpo.GotFocus, _
                            txtTanto.GotFocus, _
                            chkItaku.GotFocus, _
                            chkPrint.GotFocus, _
                            cboKUBUN.GotFocus, _
                            txtH_Denp.GotFocus, _
                            txtSiire.GotFocus
        ' The guide-message flag works once: it is cleared here and the message already shown is
        ' left in place.
        If gblnFlgGuidMsg残す Then
            gblnFlgGuidMsg残す = False
            Exit Sub
        End If
        Dim ctrl As Control
        ' Tag must hold the control's integer slot number, which selects the guide message (field
        ' 7) shown through CntFP.
        Dim intI As Integer = CInt(CType(sender, Control).Tag)
        CntFP.mcntFPstrMsg = gudt項目(intI).strMemo1
        CntFP.cntsubFP_Disp(5)
        ctrl = CType(sender, Control)
        ' Only checkboxes get the orange focus colour, and chk_Leave sets it back to transparent.
        If ctrl.GetType Is GetType(CheckBox) Then
            ctrl.BackColor = Color.Orange
        End If
    End Sub

    Private Sub chk_Leave(sender As Object, e As System.EventArgs) _
                    Handles chkItaku.Leave, chkPrint.Leave
        CType(sender, Control).BackColor = Color.Transparent
    End Sub

    Private Sub txtTenpo_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) _
                    Handles txtTenpo.KeyDown
        ' Home opens the store master search (master 3). A return of -1 means nothing was chosen,
        ' and the name label is rebuilt from the current code.
        If e.KeyCode = Keys.Home Then
            Dim intMaster As Integer = 3
            Dim lngCD As Long = fnc検索ByMasterGet(intMaster, lblTenpoNM)
            If -1 < lngCD Then
                txtTenpo.Text = lngCD.ToString
            Else
                lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
            End If
        End If
        lblTenpoNM.Refresh()
    End Sub

    ''' <summary>
    ''' Clicking the label or double-clicking does the same search, but only while the store box is
    ''' enabled. A selection moves on to the supplier, and a cancel keeps focus on the store.
    ''' </summary>
    Private Sub txtTenpo_DoubleClick(sender As Object, e As System.EventArgs) _
                    Handles lblTenpoCD.Click, txtTenpo.DoubleClick
        Dim intMaster As Integer = 3
        If txtTenpo.Enabled Then
            Dim lngCD As Long = fnc検索ByMasterGet(intMaster, lblTenpoNM)
            If -1 < lngCD Then
                txtTenpo.Text = lngCD.ToString
                txtSiire.Focus()
            Else
                lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
                txtTenpo.Focus()
            End If
            lblTenpoNM.Refresh()
        End If
    End Sub

    Private Sub txtSiire_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) _
                    Handles txtSiire.KeyDown
        ' Supplier search uses master 8. The supplier is re-read even when the search is
        ' cancelled, because fncGetSiireInfo also refreshes the tax and rounding globals.
        If e.KeyCode = Keys.Home Then
            Dim intMaster As Integer = 8
            Dim lngCD As Long = fnc検索ByMasterGet(intMaster, lblSiireNM)
            If -1 < lngCD Then
                txtSiire.Text = lngCD.ToString
            End If
            If fncGetSiireInfo(fncCheck_CInt(txtSiire.Text)) = False Then
                lblSiireNM.Text = "未登録"
                lblSOUGAKU.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Like the Home key path, but a found supplier moves focus to staff, and an unregistered one
    ''' keeps focus here.
    ''' </summary>
    Private Sub txtSiire_DoubleClick(sender As Object, e As System.EventArgs) _
                    Handles lblSiireCD.Click, txtSiire.DoubleClick
        Dim intMaster As Integer = 8
        If txtSiire.Enabled Then
            Dim lngCD As Long = fnc検索ByMasterGet(intMaster, lblSiireNM)
            If -1 < lngCD Then
                txtSiire.Text = lngCD.ToString
            End If
            If fncGetSiireInfo(fncCheck_CInt(txtSiire.Text)) = False Then
                lblSiireNM.Text = "未登録"
                lblSOUGAKU.Text = ""
                txtSiire.Focus()
            Else
                txtTanto.Focus()
            End If
        End If
    End Sub

    Private Sub txtTanto_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) _
                    Handles txtTanto.KeyDown
        ' Home opens the staff master search (master 14). On cancel the name is rebuilt from the
        ' current code.
        If e.KeyCode = Keys.Home Then
            Dim intMaster As Integer = 14
            Dim lngCD As Long = fnc検索ByMasterGet(intMaster, lblTantoNM)
            If -1 < lngCD Then
                txtTanto.Text = lngCD.ToString
            Else
                lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(txtTanto.Text))
            End If
            lblTantoNM.Refresh()
        End If
    End Sub
#End Region

End Class
