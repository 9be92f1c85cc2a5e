' Runs start-up, shutdown and function-key handling for a slip entry form. Load reads settings and
' lays out the panels. Shown paints the function keys and header, then subInitDB loads lookup
' tables, combo boxes, label layouts and grid template changes before focusing the first key
' field. After that, each function key arrives through CntFP.cntFkey_Down and either switches
' between new, change and delete modes, prints, searches, runs the update or opens the settings
' dialog. Every handler shares genmMode, the key flags in mblnFkeyUse and the check flag
' mblnChk_Cancel, and sub画面初期化 and sub処理区分画面設定 bring the screen back in line with them after each
' action.
Imports clsSITZ.ClsSITZ
Imports clsMAKER.clsMAKER
Imports clsHINBAN
Imports clsSYOHN
Imports clsSETMF
Imports clsBUMON
Imports clsSYSTM
Imports clsTANTO
Imports clsTENPO
Imports clsSIIRE
Imports clsHACY
Imports clsSNAME.clsSNAME
Imports clsTAGTR
Imports clsTAXMF
Imports GrapeCity.Win.MultiRow
Partial Public Class frmH0322MT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' sub処理区分画面設定 hides the all-row guide label and its two buttons in delete mode, and subInitDB
    ''' makes the six tax labels visible only when gobjCommDB.MultipleTax equals 1.
    ''' </summary>
    Friend WithEvents txtKaiseiDummy As System.Windows.Forms.TextBox
    Friend WithEvents btn全取消 As System.Windows.Forms.Button
    Friend WithEvents btn全解除 As System.Windows.Forms.Button
    Friend WithEvents lbl全行Guid As System.Windows.Forms.Label
    Friend WithEvents lbl消費税２ As System.Windows.Forms.Label
    Friend WithEvents lbl消費税１ As System.Windows.Forms.Label
    Friend WithEvents lbl税率２ As System.Windows.Forms.Label
    Friend WithEvents lbl税率１ As System.Windows.Forms.Label
    Friend WithEvents lblTitle消費税２ As System.Windows.Forms.Label
    Friend WithEvents lblTitle消費税１ As System.Windows.Forms.Label

    Public Sub New()

        ' この呼び出しは、Windows フォームデザイナで必要です。
        InitializeComponent()
        cboKUBUN.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Every overload ends in the parameterless constructor, so the form is built the same way
    ''' whatever the caller passes; Load takes the database object from gobjCommDB.
    ''' </summary>
    Public Sub New(ByVal strArg As String)
        Me.New()
    End Sub

    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB)
        Me.New()
    End Sub

    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB, ByVal strArg As String)
        Me.New()
    End Sub

    ''' <summary>
    ''' Runs once before the form is first shown. If fncStartMain returns False, End stops the whole
    ''' process, so none of the later set-up runs.
    ''' </summary>
    Private Sub frmH0322MT_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '内部コマンドラインからコールされた場合には接続先を読み替える

        If gobjCommDB Is Nothing Then
            ' The shared database object is created only when none exists yet, so a form opened
            ' from another screen reuses the object already in gobjCommDB.
            gobjCommDB = New clsCommDB.mclsCommDB
        End If

        ' The connection state is saved before anything else touches the connection, so FormClosed
        ' can tell whether the form or its caller owns an open connection.
        mIniCnnState = gobjCommDB.mcnnMate.State

        ' Start in new mode; sub画面初期化 below paints colours and captions from this value.
        genmMode = 処理Mode.新規

        'イニシャル処理が失敗した時には終了
        If fncStartMain() = False Then
            End
        End If


        'XML設定情報取出し
        'グローバル変数へ
        subXml_画面定義_Read()
        subInit_HeadPanel()

        ' subFkey_Function later copies these same flags into the panel, so the array must be
        ' ready before Shown.
        Call subInit_FuncPanel(mblnFkeyUse)

        Call subSet_MrsPropaty()
        ' A nonzero gintIni合計検証 makes the total box editable.
        If 0 <> gintIni合計検証 Then
            txtGoukei.ReadOnly = False
        End If

        'フォーム基本設定と項目Dataの初期化
        'フォームの基本設定
        sub画面初期化(True)
        mblnModeASP = False


        Dim objVersion As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(gstrAPL_PATH & "\clsCommDB.dll")
        If Val(objVersion.ProductVersion.Replace(".", "")) >= 2050 Then
            If gobjCommDB.gintSYS_TYPE = 1 Then
                mblnModeASP = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs once the form is on screen; the function keys and header are drawn and Refresh forces
    ''' them out before the slower database load in subInitDB starts.
    ''' </summary>
    Private Sub frmH0322MT_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Call subFkey_Function()             'ファンクションキーの表示制御
        Call CntHP.mcntHP_Disp()            'ヘッドパネル表示
        Me.Refresh()

        Call subInitDB()                    'データベース接続およびテーブル初期読み込み

    End Sub

    ''' <summary>
    ''' Writes the current operator, operator level and last CSV path back into the shared XML
    ''' settings before psb共通終了 runs.
    ''' </summary>
    Private Sub frmH0322MT_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        '基底クラスのdispose処理は正常に復帰
        gobjCommDB.Xml初期設定.Xml担当者 = glngIni担当者.ToString
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()

        ' Only a connection that was already closed when the form loaded is closed here; one a
        ' caller had open is left open for that caller.
        If mIniCnnState = ConnectionState.Closed Then
            gobjCommDB.mcnnMate.Close()
        End If

    End Sub

    ''' <summary>
    ''' Loads everything that needs the database, in this order: master data through fncInitDB,
    ''' input limits, combo boxes and name tables, label layouts, printer, operator, store, grid
    ''' template changes and tax labels. A non-empty message from fncInitDB is shown and the form
    ''' closed before any later step runs.
    ''' </summary>
    Private Sub subInitDB()

        Dim strMsg As String
        Dim LabelPath As String

        LabelPath = System.Windows.Forms.Application.StartupPath + "\Label"

        'メッセージバーの設定と表示
        CntFP.mcntFPstrMsg = " 初期情報を取得中・・・  しばらくお待ち下さい"
        ' The message text is set first and then shown with display mode 5, the same pairing used
        ' after printing and in the F15 handler.
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        strMsg = fncInitDB()
        If strMsg <> "" Then
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Close does not end this method, so Exit Sub is what keeps the remaining steps from
            ' running against a closing form.
            Me.Close()
            Exit Sub
        End If

        '検索文字数設定
        If gintJan1Type = 1 Or _
            gintJan1Type = 3 Then
            ' Digit limits follow gintJan1Type: types 1 and 3 cap the supplier code at 3 digits
            ' (999); type 2 caps the slip number at 6 digits (999999) and sets the maximum slip
            ' line count to 9. Any other type leaves the limits as they were.
            txtSiire.MaxLength = 3
            txtSiire.WelvolorMaxValue = 999
        ElseIf gintJan1Type = 2 Then
            txtDenp.MaxLength = 6
            txtDenp.WelvolorMaxValue = 999999
            gintMAX仕入伝票行 = 9
        End If


        'コンボボックスにデータをセットする

        Call subMF_Index_Get_Tenpo(cboTenpo)    '店舗名読み込み
        Call subMF_Index_Get_Siire(cboSiire)    '仕入先名読み込み
        Call subMF_Index_Get_Tanto(cboTanto)    '担当者名読み込み

        ' These tables are filled in globals only, so Nothing is passed where a combo box would
        ' go; 3, 8, 6 and 98 are passed as the group argument for each table.
        Call subMF_Index_Get_Bumon(Nothing)   '部門名読み込み
        Call subMF_Index_Get_Maker(Nothing)   'maker名読み込み
        Call subMF_Index_Get_その他名(gdtb季節, 3, Nothing)

        ' Colour and size names are read here only when their name-type flags are False.
        If gblnColorNameType = False Then
            Call subMF_Index_Get_その他名(gdtbColor, 8, Nothing)
        End If

        If gblnSizeNameType = False Then
            Call subMF_Index_Get_その他名(gdtbSIZE, 6, Nothing)
        End If

        Call subMF_Index_Get_その他名(gdtbCM, 98, Nothing)

        ' In ASP mode the label layouts are read from the remote-desktop client's redirected drive
        ' instead of the Label folder under the start-up path, and the local printer check below
        ' is skipped.
        If mblnModeASP Then
            LabelPath = "\\tsclient\c\MATE\Label"
        End If

        'グローバル変数にあらかじめ値をセットしておく
        glstLayOut.Clear()   '初期化をしておく
        ' The list is cleared first, so afterwards it holds only the layouts found under
        ' LabelPath.
        SetLayoutFiles(LabelPath, glstLayOut)


        '印刷先プリンタの表示
        If mblnModeASP = False Then
            lblPrinter.Text = fncCheckPrinter(mXml画面定義.XmlMyPrinter.Trim)
        End If

        '担当者コードの表示
        Call subTANTO_Get(False)
        ' Header field 8 gets the operator code from glngIni担当者 after subTANTO_Get; the loop calls
        ' subTANTO_Get again for as long as that field, read with CLng, is not above zero.
        CntHP.mcntHP_NAME(8) = glngIni担当者.ToString

        Do Until CLng(CntHP.mcntHP_NAME(8)) > 0
            Call subTANTO_Get(False)
        Loop

        '画面上に担当者コードを表示し、更に、それに対応する担当者名称を表示する
        Call CntHP.mcntHP_Disp()
        ' False also re-enables the key fields, sets the standard function keys and clears the
        ' grid, which the True call in Load left out.
        Call sub画面初期化(False)

#If 1 Then
        ' Then any store setting other than 99999 fixes the store: its code and name are filled in
        ' and the store inputs disabled. With 99999 the default store is only prefilled and stays
        ' editable.
        pnlKey.Enabled = True

        '処理店舗、店舗が固定の場合
        If gintIni処理店舗 <> 99999 Then
            txtTenpo.Text = gintIni処理店舗.ToString
            txtTenpo.Enabled = False
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
            cboTenpo.Enabled = False
            lblTenpoCD.Enabled = False
        Else
            '店舗に初期値をセットする
            txtTenpo.Text = gintIni店舗.ToString
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)
        End If

#End If

        '定義体の更新
        If gbln数量小数桁 Or _
            gbln原価小数桁 Or _
            gintTabOrder > 0 Or _
            gintTagDisable = 2 Or _
            gint掛率桁数 = 1 Then

            ' A new grid template is built only when at least one of the five conditions above
            ' holds; otherwise the grid keeps its template. The maker limit for gintJan1Type 3
            ' sits inside this block, so it applies only when one of those conditions is also
            ' true.
            Dim templ As New Template_F0322MT
            If gbln数量小数桁 Then
                templ.KOSU.DecimalPlaces = 2
            End If

            If gbln原価小数桁 Then
                templ.DKIN.DecimalPlaces = 2
            End If

            If gintJan1Type = 3 Then
                templ.MAKER.Maximum = 999
            End If

            If gint掛率桁数 = 1 Then
                templ.KAKERITU.DecimalPlaces = 0
            End If

            ' Tab order 1 sends input from BUMON straight to HINBAN and takes JAN, JAN_NM, COLOR,
            ' SIZE, TEIKA, UKINS, KISETU and MAISU out of the tab sequence.
            If gintTabOrder = 1 Then
                With templ
                    .JAN.TabStop = False
                    .BUMON.TabIndex = 2
                    .HINBAN.TabIndex = 3
                    .JAN_NM.TabStop = False
                    .COLOR.TabStop = False
                    .SIZE.TabStop = False
                    .TEIKA.TabStop = False
                    .UKINS.TabStop = False
                    .KISETU.TabStop = False
                    .MAISU.TabStop = False
                End With
            End If
            ' gintTagDisable 2 also removes TAG and MAISU from the tab sequence, whatever tab
            ' order was chosen.
            If gintTagDisable = 2 Then
                'MVT75 Access違反対策
                With templ
                    .TAG.TabStop = False
                    .MAISU.TabStop = False
                End With
            End If
            ' The grid switches to the adjusted template only here, after all changes to it are
            ' made.
            mrsMeisai.Template = templ
        End If
        'MVT73 メーカー入力コード２文字対応　2016/2/25
        If mXml画面定義.XmlMAKER IsNot Nothing Then
            ' Header cell 10 takes the maker caption from the screen XML only when one is stored
            ' there.
            mrsMeisai.ColumnHeaders(0).Cells(10).Value = mXml画面定義.XmlMAKER
        End If
        ' The tax rate and tax amount labels for two rates appear only with MultipleTax set to 1;
        ' sub画面初期化 fills them with " %" and "0".
        If (gobjCommDB.MultipleTax = 1) Then
            lblTitle消費税１.Visible = True
            lblTitle消費税２.Visible = True
            lbl税率１.Visible = True
            lbl税率２.Visible = True
            lbl消費税１.Visible = True
            lbl消費税２.Visible = True
        End If

        'Label印刷開始時にMessageBox出力禁止とする
        gobjCommDB.mblnMsgBox禁止 = True

        ' From this point the shared object is told not to show message boxes, so label printing
        ' runs without them.
        cboKUBUN.Focus() '入力可能コントロールにフォーカスセット

        ' mblnChk_Cancel is cleared last, so input checks resume only once focus is on the
        ' category combo.
        mblnChk_Cancel = False
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Copies flags 1 to 24 into the function panel and redraws it with display mode 1; element 0
    ''' of mblnFkeyUse is never copied. Any change to mblnFkeyUse shows on the panel only after this
    ''' call.
    ''' </summary>
    Private Sub subFkey_Function()

        Dim intCntFP As Integer

        'ファンクションキーの表示制御
        For intCntFP = 1 To 24
            CntFP.mcntFPintF_FUNC(intCntFP) = mblnFkeyUse(intCntFP)
        Next intCntFP
        CntFP.cntsubFP_Disp(1)

    End Sub

    ''' <summary>
    ''' Resets totals, tax fields and mode colours. mblnChk_Cancel is raised at the start and
    ''' lowered at the end so input checks stay quiet while fields change. With blnKeyInit False it
    ''' also re-enables the key inputs, restores the standard function keys, empties the grid and
    ''' re-creates the detail arrays.
    ''' </summary>
    Private Sub sub画面初期化(ByVal blnKeyInit As Boolean)

        mblnChk_Cancel = True

        Call subInit_KeyControl(blnKeyInit)

        With Me

            txtUnsou.Text = "0"
            txtUnsou.Enabled = False
            lblTkosu.Text = "0"
            txtGoukei.Text = "0"
            lblTDkei.Text = "0"
            lblTUkei.Text = "0"
            txtTAX.Text = "0"
            txtTAX.Enabled = False
            .lbl税率１.Text = " %"
            .lbl税率２.Text = " %"
            .lbl消費税１.Text = "0"
            .lbl消費税２.Text = "0"
        End With

        'HeaderPanelコード、キーFuncion再表示
        Call sub処理区分画面設定(genmMode)

        With Me
            'キーパネルクリア と同時に実行
            If blnKeyInit = False Then  'キークリアしたとき

                '全選択解除仕掛はあとにする　05・11・18

                If .pnlKey.Enabled = False Then
                    .pnlKey.Enabled = True
                End If

                ' Store inputs are re-enabled only when the store is not fixed, so a fixed store
                ' set in subInitDB stays locked.
                If gintIni処理店舗 = 99999 Then
                    If .txtTenpo.Enabled = False Then
                        .txtTenpo.Enabled = True
                    End If
                    If .cboTenpo.Enabled = False Then
                        .cboTenpo.Enabled = True
                    End If
                End If
                If .cboKUBUN.Enabled = False Then
                    .cboKUBUN.Enabled = True
                End If
                If .txtSiire.Enabled = False Then
                    .txtSiire.Enabled = True
                End If
                If .cboSiire.Enabled = False Then
                    .cboSiire.Enabled = True
                End If
                If .chkItaku.Enabled = False Then
                    .chkItaku.Enabled = True
                End If
                If .txtSDate.Enabled = False Then
                    .txtSDate.Enabled = True
                End If
                If .txtDDate.Enabled = False Then
                    .txtDDate.Enabled = True
                End If
                If .txtDenp.Enabled = False Then
                    .txtDenp.Enabled = True
                End If

                ' The three name labels are set back to the colour (192, 255, 255).
                .lblTenpoNM.BackColor = Color.FromArgb(192, 255, 255)
                .lblSiireNM.BackColor = Color.FromArgb(192, 255, 255)
                .lblTantoNM.BackColor = Color.FromArgb(192, 255, 255)

            End If
        End With


        'キーパネルクリアと同時に実行
        If blnKeyInit = False Then

            ' Standard key set after a clear: 12 (run), 17 (settings) and 5 are turned off and the
            ' other listed keys on; keys not named here keep their previous flags.
            mblnFkeyUse(1) = True
            mblnFkeyUse(3) = True
            mblnFkeyUse(6) = True
            mblnFkeyUse(7) = True
            mblnFkeyUse(8) = True
            mblnFkeyUse(9) = True
            mblnFkeyUse(11) = True
            mblnFkeyUse(12) = False
            mblnFkeyUse(13) = True
            mblnFkeyUse(17) = False
            mblnFkeyUse(5) = False

            Call subFkey_Function()                      'ファンクションキーの更新

            '明細Dataクリアと、明細Gridの初期化
            If mrsMeisai.RowCount > 0 Then
                ' The row count is changed only when the grid has rows.
                mrsMeisai.RowCount = 0
            End If

            'キーパネルクリアにもどす　05・11・18
            ReDim gudtMeisai(5)
            ' ReDim without Preserve discards all detail and initial-value data, leaving six empty
            ' elements, 0 to 5, in each array.
            ReDim gudtIniValue(5)

            mdecOldTax = 0
        End If

        ' With gblnUse False the lblTDkei text is drawn in white; F12 sets it back to black before
        ' running.
        If gblnUse = False Then
            lblTDkei.ForeColor = Color.White
            lblTDkei.Refresh()
        End If

        ' These per-slip values are cleared on every call, whichever branch ran.
        mstrNextFocus = ""

        mblnChk_Cancel = False
        mblnDoubleAction = False
        mintMaxGyo = 0

    End Sub

    ''' <summary>
    ''' Shift switches the panel to display mode 2 until KeyUp restores mode 1. Arrow keys move
    ''' focus between fields except in the grid and the category combo, which keep their arrows;
    ''' Down is also left to the slip-number box.
    ''' </summary>
    Private Sub frmH0322MT_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.ShiftKey
                CntFP.cntsubFP_Disp(2)

            Case Keys.F1 To Keys.F24
                ' Keys.F1 is 112, so subtracting 111 gives 1, and F24 (135) gives 24, matching the
                ' panel's key numbers.
                CntFP.cntFkey_Down_Chk(e.KeyCode - 111) 'Fキー処理呼出
            Case Keys.Up
                'MVT31 制御強化
                If Me.ActiveControl IsNot mrsMeisai AndAlso _
                    Me.ActiveControl IsNot cboKUBUN Then
                    'プログラムから直接 PreviewKeyDown を発生させる
                    mblnFlgUpKey = True
                    ' mblnFlgUpKey is True only while SelectNextControl moves focus backwards, so
                    ' handlers that run during that move can tell it came from Up; it is reset on
                    ' every Up press.
                    Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                End If
                mblnFlgUpKey = False
            Case Keys.Down
                If Me.ActiveControl IsNot mrsMeisai AndAlso _
                    Me.ActiveControl IsNot cboKUBUN AndAlso _
                    Me.ActiveControl IsNot txtDenp Then
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End If
            Case Keys.PageUp
            Case Keys.PageDown
        End Select


    End Sub

    Private Sub frmH0322MT_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(1)
        End If

    End Sub

    'ファンクションキー表示にマウスが移った時の入力チェック制御
    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse

        ' On False both the text-box exit checks and the form's own checks are switched on again.
        ' On True for keys 1, 3 and 13 they are switched off, so pointing at close, new or key 13
        ' does not set off validation of the field being left.
        If e = False Then
            mblnChk_Cancel = False
            WelvolorTextBox.WelvolorTextBox.WelvolorExitCheckSh = True
        Else

            If intI = 1 Or intI = 3 Or intI = 13 Then
                WelvolorTextBox.WelvolorTextBox.WelvolorExitCheckSh = False
                mblnChk_Cancel = True
                If intI = 12 Then
                    Exit Sub
                End If
            End If

        End If

    End Sub

    'fキー押したとき
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        '-- 新規処理は、現在の伝票が汚れていた時、クリア処理(注意メッセージ付き) → キー入力へ
        Select Case e
            ' Dispatches the key number raised by the panel. The new, change and delete branches
            ' refresh the mode screen and key flags before subSetFocus_KeyControl puts focus back
            ' on the key fields.
            Case 1
                Me.Close()
                Exit Sub
            Case 3      '新規
                Call sub画面初期化(False)
                'メッセージバーの設定と表示
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)

                '適切なフォームへのフォーカス移動
                Call subSetFocus_KeyControl()

            Case 5      '問い合わせ

                Exit Sub

            Case 6
                ' F6 resets the key controls, returns to new mode and clears the slip number
                ' without calling sub画面初期化.
                Call subInit_KeyControl(True)

                genmMode = 処理Mode.新規
                Call sub処理区分画面設定(genmMode)

                txtDenp.Text = ""

                mblnFkeyUse(11) = True
                Call subFkey_Function()                      'ファンクションキーの更新

                '適切なフォームへのフォーカス移動
                Call subSetFocus_KeyControl()

            Case 7      '変更
                '処理モードを変更モードへ

                Dim frmPass As FrmPassWard.frmPassW = Nothing

                ' The password dialog appears only when gintIni伝票変更Pass is above zero, and the
                ' mode changes only if that dialog ends with Yes.
                If gintIni伝票変更Pass > 0 Then
                    frmPass = New FrmPassWard.frmPassW
                    frmPass.ShowDialog()
                End If

                ' OrElse matters here: when no password is required, frmPass is never created,
                ' and the right-hand test is skipped so the dialog result is never read.
                If gintIni伝票変更Pass = 0 OrElse frmPass.DialogResult = Windows.Forms.DialogResult.Yes Then

                    genmMode = 処理Mode.変更
                    Call sub処理区分画面設定(genmMode)

                    mblnFkeyUse(11) = True '仮
                    Call subFkey_Function()                      'ファンクションキーの更新

                    '適切なフォームへのフォーカス移動
                    Call subSetFocus_KeyControl()

                End If

            Case 8      '削除

                Dim frmPass As FrmPassWard.frmPassW = Nothing

                If gintIni伝票削除Pass > 0 Then
                    frmPass = New FrmPassWard.frmPassW
                    frmPass.ShowDialog()
                End If

                ' As in change mode, OrElse keeps frmPass from being read when no password dialog
                ' was shown.
                If gintIni伝票削除Pass = 0 OrElse frmPass.DialogResult = Windows.Forms.DialogResult.Yes Then

                    genmMode = 処理Mode.削除
                    Call sub処理区分画面設定(genmMode)

                    mblnFkeyUse(11) = True '仮
                    Call subFkey_Function()                      'ファンクションキーの更新

                    '適切なフォームへのフォーカス移動
                    Call subSetFocus_KeyControl()

                End If

            Case 9      '印刷
                Dim intKubun As Integer
                Dim strSQL As String

                intKubun = cboKUBUN.SelectedIndex + 1
                If intKubun > 2 Then
                    intKubun = intKubun + 8
                End If
                ' New mode prints by the store in txtTenpo through fncMakePrintSQL; change and
                ' delete modes print the slip on screen and need at least one grid row.
                If genmMode = 処理Mode.新規 Then
                    strSQL = fncMakePrintSQL(fncCheck_CInt(txtTenpo.Text))
                Else
                    If mrsMeisai.RowCount < 1 Then
                        Dim strMsg As String = "印刷する伝票データを検索、選択し、 表示してから行います。"
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        strSQL = fncMakeNowSQL()
                    End If
                End If

                '印刷処理追加
                Me.Cursor = Cursors.WaitCursor
                ' The print flag is updated only after fncPrint returns True in new mode.
                If fncPrint(CntFP, strSQL) = True And genmMode = 処理Mode.新規 Then
                    Me.Refresh()
                    fncUpdatePrintFlg(CntFP)
                End If
                Me.Refresh()
                Me.Cursor = Cursors.Default

                ' Progress is reset to 0 with display mode 6 and the message bar cleared with mode
                ' 5.
                CntFP.mcntFPintPbar(0) = 0
                CntFP.cntsubFP_Disp(6)

                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)

                '適切なフォームへのフォーカス移動
                Call subSetFocus_KeyControl()

            Case 11

                Dim intDenpNo As Integer = 0

                ' The search dialog returns the chosen slip number in intDenpNo. In new mode that
                ' number is loaded through fncGet_1発注伝票 and shown; in the other modes the slip
                ' read by gobjSITZ is shown.
                If fnc検索_FrmDENP_GET(genmMode, intDenpNo) Then

                    If genmMode = 処理Mode.新規 Then '発注残検索
                        If fncGet_1発注伝票(intDenpNo, 0) Then
                            subDisp_1発注伝票()
                        End If
                    Else
                        If gobjSITZ.FncSITZ_DATA_Get Then
                            sub表示_1仕入伝票()
                        End If
                    End If
                End If

            Case 12     '実行

                '2重登録防止
                If mblnDoubleAction Then Exit Sub

                ' Moving focus to the function panel first makes the control being edited lose
                ' focus before fnc実行処理 runs.
                Call CntFP.Focus()

                lblTDkei.ForeColor = Color.Black
                lblTDkei.Refresh()

                ' On success the new-mode slip number is cleared, the screen reset with the key
                ' fields re-enabled and gblnFlgGuidMsg残す set; on failure the screen stays as it
                ' was.
                If fnc実行処理(genmMode) Then

                    'フォームの初期状態へのセット(変更処理時、検索により表示されたデータを保持したいので画面設定メソッドを変更)
                    If genmMode = 処理Mode.新規 Then
                        txtDenp.Text = ""
                        Call txtDenp.Refresh()
                    End If

                    sub画面初期化(False)

                    gblnFlgGuidMsg残す = True

                    '適切なフォームへのフォーカス移動
                    Call subSetFocus_KeyControl()

                End If

                ' mblnDoubleAction is cleared whether or not the run succeeded.
                mblnDoubleAction = False

            Case 13

                ' Checks are switched back on before the master search, undoing what hovering over
                ' key 13 switched off.
                mblnChk_Cancel = False

                Call fnc検索ByMasterGet(-14, Nothing)

                CntFP.cntsubFP_Disp(1)
                Call subSetFocus_KeyControl()

            Case 15

                Dim strMsg As String                'MessageBox用
                Dim MB_result As DialogResult

                strMsg = "伝票印刷対象となっているデータを" + vbCrLf +
                         "　　" + "印刷対象外に変更します。よろしいですか？"

                ' Button2 makes No the default, so a stray Enter leaves the print flags as they
                ' are.
                MB_result = MessageBox.Show(strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

                If MB_result = Windows.Forms.DialogResult.Yes Then
                    If fncUpdatePrintFlg(CntFP) Then
                        CntFP.mcntFPstrMsg = " 伝票印刷対象データを対象外に変更しました"
                    Else
                        CntFP.mcntFPstrMsg = " 印刷済フラグの更新処理に失敗しました"
                    End If
                    CntFP.cntsubFP_Disp(5)
                    CntFP.Refresh()
                End If
                CntFP.cntsubFP_Disp(1)

            Case 17

                ' On Yes the current item settings are written to the XML file, read back into the
                ' globals and item data, applied to the form, and the screen reset, in that order.
                Dim objForm As New frmH0322MT_設定

                Call objForm.ShowDialog()

                '変更があればフォームの初期化
                If objForm.DialogResult = Windows.Forms.DialogResult.Yes Then

                    Call subSaveMyXML()

                    Call subXml_画面定義_Read()                 'グローバル変数へ
                    Call subXml_to_項目Data()

                    Call sub画面項目セット処理()                'フォーム項目の表示設定
                    Call sub画面初期化(True)                          'フォーム基本設定と項目Dataの初期化

                End If

                objForm = Nothing

                CntFP.cntsubFP_Disp(1)

                '適切なフォームへのフォーカス移動
                Call subSetFocus_KeyControl()

        End Select

    End Sub

    ''' <summary>
    ''' Serialises mXml画面定義 as XmlData to C_FILE_MyXML under the application path, overwriting any
    ''' earlier file and using the system default encoding. Items 2 to 12 of gudt項目 are each
    ''' flattened to one line by fncMake1Line into the matching property first.
    ''' </summary>
    Private Sub subSaveMyXML()

        Dim Sw As System.IO.StreamWriter
        Dim serCust As System.Xml.Serialization.XmlSerializer
        Dim strFile As String

        strFile = gstrAPL_PATH & C_FILE_MyXML
        Sw = New System.IO.StreamWriter(strFile, False, System.Text.Encoding.Default)
        'シリアル化クラスのインスタンス作成
        serCust = New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

        mXml画面定義.Xml区分 = fncMake1Line(gudt項目(2))
        mXml画面定義.Xml委託仕入 = fncMake1Line(gudt項目(3))
        mXml画面定義.Xml伝票印刷 = fncMake1Line(gudt項目(4))
        mXml画面定義.Xml店舗 = fncMake1Line(gudt項目(5))
        mXml画面定義.Xml仕入先 = fncMake1Line(gudt項目(6))
        mXml画面定義.Xml備考 = fncMake1Line(gudt項目(7))
        mXml画面定義.Xml担当者 = fncMake1Line(gudt項目(8))
        mXml画面定義.Xml処理日付 = fncMake1Line(gudt項目(9))
        mXml画面定義.Xml伝票日付 = fncMake1Line(gudt項目(10))
        mXml画面定義.Xml伝票番号 = fncMake1Line(gudt項目(11))
        mXml画面定義.Xml発注伝番 = fncMake1Line(gudt項目(12))

        serCust.Serialize(Sw, mXml画面定義)

        Sw.Close()

    End Sub

    ''' <summary>
    ''' Colours the form and both panels for the mode and sets the mode caption. Change mode sets
    ''' chkPrint from the saved print default, checked only when that default is true and the box is
    ''' visible. Delete mode makes the grid read-only and hides the all-row guide and buttons; the
    ''' other modes show them.
    ''' </summary>
    Private Sub sub処理区分画面設定(ByVal enmMode As 処理Mode)

        'HeaderPanelコード、キーFuncion再表示

        Select Case enmMode
            Case 処理Mode.新規  '処理区分での背景色、説明文字、文字色の設定
                Me.BackColor = gcolB新規
                pnlKey.BackColor = gcolB新規
                pnlTAIL.BackColor = gcolB新規

                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF新規

                lbl処理区分.Text = gstr新規処理
                mrsMeisai.ReadOnly = False

                'MVT122 Add Start 2019/11/15
                txtH_Denp.Enabled = True
                'MVT122 End

            Case 処理Mode.変更
                Me.BackColor = gcolB変更
                pnlKey.BackColor = gcolB変更
                pnlTAIL.BackColor = gcolB変更

                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF変更

                lbl処理区分.Text = gstr変更処理
                mrsMeisai.ReadOnly = False

                'MVT122 Add Start 2019/11/15
                txtH_Denp.Enabled = False
                'MVT122 End

                'MVT342　モードが変更の場合に印刷フラグを反映 2019/08/19
                chkPrint.Checked = CBool(gudt項目(4).strNewSet) And chkPrint.Visible

            Case 処理Mode.削除
                Me.BackColor = gcolB削除
                pnlKey.BackColor = gcolB削除
                pnlTAIL.BackColor = gcolB削除

                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF削除

                lbl処理区分.Text = gstr削除処理
                mrsMeisai.ReadOnly = True

                'MVT122 Add Start 2019/11/15
                txtH_Denp.Enabled = False
                'MVT122 End
        End Select

        With Me
            If genmMode = 処理Mode.削除 Then
                .lbl全行Guid.Visible = False
                .btn全取消.Visible = False
                .btn全解除.Visible = False
            Else
                .lbl全行Guid.Visible = True
                .btn全取消.Visible = True
                .btn全解除.Visible = True
            End If
        End With

    End Sub

#Region " フィールド宣言 "
    ''' <summary>
    ''' Indexes 1 to 24 match function keys F1 to F24; subFkey_Function never reads index 0.
    ''' </summary>
    Private mblnFkeyUse(24) As Boolean

    ''' <summary>
    ''' Connection state seen in Load, compared again in FormClosed.
    ''' </summary>
    Private mIniCnnState As System.Data.ConnectionState

    Private mctrlKey(12) As Control
    Private mlng総合計額 As Long = 0

    ''' <summary>
    ''' F12 refuses a second run while this is True; F12 clears it after each run and sub画面初期化
    ''' clears it too.
    ''' </summary>
    Private mblnDoubleAction As Boolean = False
    ''' <summary>
    ''' Set in Load from the clsCommDB.dll version and system type; when True it redirects the label
    ''' folder and skips the printer check.
    ''' </summary>
    Dim mblnModeASP As Boolean = False



    Private mintReadDenp As Integer = 0
    Private mstrNextFocus As String = ""
    Dim mdecOldTax As Decimal = 0
    Private mintMaxGyo As Integer = 0
#End Region

End Class
