Imports System.Xml.Serialization
Imports System.IO


Partial Public Class frmH0322MT
    Inherits System.Windows.Forms.Form

#Region " メンバー変数 ---------------------------------------------------------------------------------------------"

#End Region

#Region " コントロール ---------------------------------------------------------------------------------------------"
#End Region

#Region " 処理区分別処理キーの使用可否 ---------------------------------------------------------------------------"
    ''' <summary>
    ''' Sets the enabled flags for function keys 1, 3, 5-9, 11-13 and 17 by mode, then
    ''' subFkey_Function applies the array. New mode enables only 3 and 12, and change and delete
    ''' also enable 9. Any other mode leaves the array untouched. Slots not listed here, such as 15,
    ''' keep the values subInit_FuncPanel gave them.
    ''' </summary>
    Private Sub sub処理区分Fkey設定(ByVal enmMode As 処理Mode)

        Select Case enmMode
            Case 処理Mode.新規
                mblnFkeyUse(1) = False      '終　了
                mblnFkeyUse(3) = True       '中　止
                mblnFkeyUse(5) = False      'フリー
                mblnFkeyUse(6) = False      '新　規
                mblnFkeyUse(7) = False      '変　更
                mblnFkeyUse(8) = False      '削　除
                mblnFkeyUse(9) = False      '印　字
                mblnFkeyUse(11) = False     '検　索
                mblnFkeyUse(12) = True      '実　行
                mblnFkeyUse(13) = False     '担当者
                mblnFkeyUse(17) = False     '設　定
            Case 処理Mode.変更, 処理Mode.削除
                mblnFkeyUse(1) = False      '終　了
                mblnFkeyUse(3) = True       '中　止
                mblnFkeyUse(5) = False      'フリー
                mblnFkeyUse(6) = False      '新　規
                mblnFkeyUse(7) = False      '変　更
                mblnFkeyUse(8) = False      '削　除
                mblnFkeyUse(9) = True       '印　字
                mblnFkeyUse(11) = False     '検　索
                mblnFkeyUse(12) = True      '実　行
                mblnFkeyUse(13) = False     '担当者
                mblnFkeyUse(17) = False     '設　定
        End Select

        subFkey_Function()
    End Sub

#End Region


#Region " 担当者情報関連 -------------------------------------------------------------------------------------------"
    ''' <summary>
    ''' Looks up the operator code held in CntHP.mcntHP_NAME(8) for company gintIni会社. mblnERR_On is
    ''' raised first and is cleared only when subTANTO_OK accepts the code. With blnCheck False the
    ''' password step is skipped, and with blnCheck True a stored password of 0 also skips it;
    ''' otherwise the dialog must return the same number. While mblnChk_Cancel is set the lookup is
    ''' skipped, but the panel is still redrawn and the flag is reset for the next call.
    ''' </summary>
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)

        Dim lngTANTO As Long
        Dim blnFlag As Boolean
        Dim strMsg As String

        mblnERR_On = True

        If mblnChk_Cancel = False Then

            ' CLng throws on text that is not numeric, so this slot must hold a number by the time
            ' this runs.
            lngTANTO = CLng(CntHP.mcntHP_NAME(8))

            gobjTanto.mintKAISYA = gintIni会社
            gobjTanto.mlngCD = lngTANTO
            blnFlag = gobjTanto.fncTANTO_Check

            If blnFlag = True Then
                If blnCheck = False Then
                    Call subTANTO_OK(lngTANTO)
                Else
                    If gobjTanto.mintPassWord = 0 Then
                        Call subTANTO_OK(lngTANTO)
                    Else
                        gobjPassWord.ShowDialog()
                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                            Call subTANTO_OK(lngTANTO)
                        Else
                            strMsg = "パスワードが違います。担当者入力できません"
                            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            mblnERR_On = True
                            ' After a wrong password, the code is handed to fnc検索ByMasterGet(-14,
                            ' Nothing) with mblnERR_On still True, the same path an unknown code
                            ' takes below.
                            Call fnc検索ByMasterGet(-14, Nothing)
                        End If
                    End If
                End If
            Else
                CntHP.mcntHP_NAME(9) = "担当者未登録"
                mblnERR_On = True
                Call fnc検索ByMasterGet(-14, Nothing)
            End If
        End If
        CntHP.mcntHP_Disp()
        mblnChk_Cancel = False
    End Sub

    ''' <summary>
    ''' Writes the accepted code back zero padded to five digits, e.g. 42 becomes "00042", shows the
    ''' name, and copies the code and level into glngIni担当者 and gintIni担当Level. Clearing mblnERR_On
    ''' here is what marks the operator as valid.
    ''' </summary>
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)

        CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name

        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel
        mblnERR_On = False

    End Sub

#End Region

#Region " 実行処理 -------------------------------------------------------------------------------------------------"
    ''' <summary>
    ''' Returns True only when the slip was inserted, updated or deleted; every earlier exit returns
    ''' False before anything is written. The grid error flag and row count are checked first. The
    ''' header, tag and character checks run only outside delete mode, and the total check only when
    ''' gintIni合計検証 is nonzero. The duplicate slip check runs only in new mode, and the optional
    ''' confirmation comes last.
    ''' </summary>
    Private Function fnc実行処理(ByVal enmMode As 処理Mode) As Boolean

        Dim blnMake As Boolean
        Dim intRet As DialogResult
        Dim strMsg As String = ""
        Dim strActionName As String = ""
        Dim intGoukei As Integer
        Dim intLine As Integer
        Dim strUpdate As String

        intGoukei = fncCheck_CInt(txtGoukei.Text)

        ' mblnDoubleAction is set on entry and is not cleared anywhere in this function.
        mblnDoubleAction = True

        If mblnFlgMrsNG = True Then
            strMsg = "正しくない入力値があります。 処理を中止します。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Row loops here stop at RowCount - 2, so the last grid row is never posted; a grid with
        ' one row therefore has no detail lines.
        If mrsMeisai.RowCount = 1 Then
            strMsg = "データが完全に入力されていません。 処理を中止します。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        If enmMode <> 処理Mode.削除 Then
            If fncCheck_HeddaKeyValue() = False Then
                Return False
            End If

            '① 必須項目のチェック

            intLine = CheckTagValue()
            ' CheckTagValue gives the first line lacking a tag number, or 0 when all rows pass;
            ' answering No continues with that tag left empty.
            If 0 < intLine Then
                strMsg = ""
                strMsg = intLine.ToString & "行目のタグ番号の入力がありません。" & " 中止しますか？"
                intRet = MessageBox.Show(strMsg, "確認", _
                                          MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If intRet = Windows.Forms.DialogResult.Yes Then
                    Return False
                End If
            End If

            ' ② Mrsのエラーを検証

            intLine = CheckErrChar()
            ' CheckErrChar returns a positive line number for a bad row, and this function adds no
            ' message of its own for that case.
            If 0 < intLine Then
                Return False
            End If
        End If

        '③ 総合計額と計算額の検証
        If gintIni合計検証 <> 0 Then
            ' intGoukei comes from the total box through fncCheck_CInt and must equal mlng総合計額
            ' exactly; e.g. an entered 10500 against a computed 10480 stops the run and returns
            ' focus to the total box.
            If intGoukei <> mlng総合計額 Then
                strMsg = "伝票合計額が計算額と異なります。" & vbNewLine & "      処理を中止します。"
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtGoukei.Focus()
                Return False
            End If
        End If

        '④ データによるチェック

        If enmMode <> 処理Mode.変更 OrElse gintTabOrder <> 1 Then
            ' Only new mode looks for an existing slip: fncGetDenpCount(True) above 0 blocks the
            ' insert.
            If enmMode = 処理Mode.新規 AndAlso fncGetDenpCount(True) > 0 Then
                strMsg = "既にこの伝票はあります。 処理を中止します。"
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        End If

        '⑤ 実行
        If gblnIni実行chk = True Then
            ' When gblnIni実行chk is False no question is asked and strActionName stays empty, so
            ' the status line shows only " 実行中・・・".
            Select Case enmMode
                Case 処理Mode.新規
                    strActionName = "　新規登録処理　"
                Case 処理Mode.変更
                    strActionName = "　変更登録処理　"
                Case 処理Mode.削除
                    strActionName = "　削除処理　"
            End Select

            strMsg = strActionName & "を実行してもいよろしいですか？　"
            intRet = MessageBox.Show(strMsg, "確認", _
                                     MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If intRet = Windows.Forms.DialogResult.No Then Return False
        End If

        CntFP.mcntFPstrMsg = strActionName & " 実行中・・・"
        CntFP.cntsubFP_Disp(5)
        ' Refresh paints the status text at once, before the data building and database calls that
        ' follow on the same thread.
        CntFP.Refresh()

        'DB仕入情報作成
        If (0 > fncMake仕入Data(genmMode)) Then
            strMsg = "実行時のデータチェックで失敗しました。 処理を中止します。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
            Return False
        End If

        ' Header values for the write: terminal, operator code parsed from txtTanto (CLng throws
        ' on non-numeric text), company, program id, the detail count as RowCount - 1 to match the
        ' 1-based mudtM, the upper bound of mudtMB, the read count and the totals record
        ' gudtGoukei.
        With gobjSITZ
            .mintTNMTNO = gintIni端末
            .mlngTANTO = CLng(txtTanto.Text)
            .mintKaisya = gintIni会社
            .mstrPGMID = gstrPGMID
            .mintM_udt_Max = mrsMeisai.RowCount - 1
            .mintMB_udt_Max = .mudtMB.Length - 1

            .mintM_Read_Max = gintReadMax
            .mudtT = gudtGoukei

        End With

        ' Before the write, each detail with a JAN above 0 gets an item flag: 1 when
        ' fncSyohn_Check_NoDelete passes and gblnSyohnFlag is False, 0 when it passes and the flag
        ' is True, and 2 when the check fails. Delete mode skips this loop.
        If enmMode <> 処理Mode.削除 Then
            For intLine = 1 To mrsMeisai.RowCount - 1
                If gobjSITZ.mudtM(intLine).lngJAN > 0 Then
                    gobjSYOHN.mintKaisya = gintIni会社
                    gobjSYOHN.mintTenpo = gobjSITZ.mudtKey.intTENPO
                    gobjSYOHN.mlngCd = gobjSITZ.mudtM(intLine).lngJAN
                    'ほぼ削除商品でないことのチェック （既チェック画面、未チェック画面の一覧を出すのがよいのか　そして中止とれる様に）
                    If gobjSYOHN.fncSyohn_Check_NoDelete Then
                        '準削除中も更新対象とする　例　店舗移動などで商品の参照や入力をしたい　マスタ見本
                        If gblnSyohnFlag = False Then
                            gobjSITZ.mudtM(intLine).intJAN_Flag = 1      '新規
                        Else
                            gobjSITZ.mudtM(intLine).intJAN_Flag = 0      '読み込んだだけ（新規では触っているBで将来削除げんてい）
                        End If
                    Else
                        ' The log line is written only when the flag changes to 2, so a line
                        ' already flagged 2 is not logged again.
                        If gobjSITZ.mudtM(intLine).intJAN_Flag <> 2 Then
                            gobjSITZ.mudtM(intLine).intJAN_Flag = 2         '削除
                            gobjCommDB.psbログ出力("付番JANの作成ﾌﾗｸﾞ修正 JAN=" & gobjSITZ.mudtM(intLine).lngJAN.ToString)
                        End If
                    End If
                End If

            Next
        End If


        ' Exactly one of the three write calls runs for the three modes; strMsg holds the success
        ' text and is replaced if the call returns False.
        Select Case enmMode
            Case 処理Mode.新規
                blnMake = gobjSITZ.FncSITZ_Insert_Syori()
                strMsg = "伝票番号 :   " & txtDenp.Text & " を新規登録しました。"
            Case 処理Mode.変更
                blnMake = gobjSITZ.FncSITZ_Update_Syori()
                strMsg = "伝票番号 :   " & txtDenp.Text & " を変更登録しました。"
            Case 処理Mode.削除
                blnMake = gobjSITZ.FncSITZ_Delete_Syori()
                strMsg = "伝票番号 :   " & txtDenp.Text & " を削除しました。"
        End Select

        If blnMake = True Then
            ' UpDate_Syohn runs only after a successful write. Its failures are shown as a list of
            ' JAN codes, but they do not change the returned result.
            strUpdate = UpDate_Syohn()

            If strUpdate <> "" Then
                strUpdate = "次の商品コードの SSDATE, ESDATE, HKOSUの更新に失敗しました" & vbNewLine & strUpdate
                MessageBox.Show(strUpdate, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            CntFP.mcntFPstrMsg = strMsg
            CntFP.cntsubFP_Disp(5)
        Else
            ' On failure the message is also written through psbログ出力 before it is shown, and the
            ' status line is cleared.
            strMsg = "伝票番号 :   " & txtDenp.Text & " の登録(削除)に失敗しました。"
            gobjCommDB.psbログ出力(strMsg)

            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
        End If
        Return blnMake

    End Function
#End Region

#Region " 担当者入力制限 -------------------------------------------------------------------------------------------"
    ''' <summary>
    ''' These focus handlers put a guidance line in CntFP status slot 5; the total box's text
    ''' depends on whether it is read-only.
    ''' </summary>
    Private Sub txtUnsou_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnsou.GotFocus
        CntFP.mcntFPstrMsg = "運送費を入力してください"
        CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub txtTAX_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTAX.GotFocus
        CntFP.mcntFPstrMsg = "消費税額を入力してください"
        CntFP.cntsubFP_Disp(5)
    End Sub

#End Region

#Region " 総合計額関連 ---------------------------------------------------------------------------------------------"

    Private Sub txtGoukei_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGoukei.GotFocus
        If txtGoukei.ReadOnly = True Then
            CntFP.mcntFPstrMsg = "伝票合計額の入力は出来ません"
        Else
            CntFP.mcntFPstrMsg = "伝票合計額を入力してください"
        End If

        CntFP.cntsubFP_Disp(5)
    End Sub
#End Region

#Region " 総合計額でのキーイベント処理-----------------------------------------------------------------------------"
    ''' <summary>
    ''' Enter in an editable total box moves focus to function key 12, the run key; a read-only box
    ''' ignores the key here.
    ''' </summary>
    Private Sub txtGoukei_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGoukei.KeyDown
        If txtGoukei.ReadOnly = False Then
            If (e.KeyCode = Keys.Enter) Then
                ' 実行ボタンへフォーカス移動
                CntFP.cntsubFP_Focus(12)
            End If
        End If
    End Sub
#End Region

#Region " 総合計額計算 ---------------------------------------------------------------------------------------------"
    ''' <summary>
    ''' Leaving the tax box or the transport cost box recalculates all totals through subTotal_ALL,
    ''' so the totals follow every committed change to either box.
    ''' </summary>
    Private Sub subTAX_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTAX.Validated, txtUnsou.Validated
        Call subTotal_ALL()
    End Sub

#End Region

#Region " ユーザー登録メニュー関連 ---------------------------------------------------------------------------------"
    ''' <summary>
    ''' Builds one comma separated line: the name; level, init, index and tab stop as four digits
    ''' each; focus as five digits; strNewSet left padded with spaces to eight characters; then two
    ''' memos. E.g. name "txtTenpo", level 1, init 0, index 5, tab stop 1, focus 10, NewSet "ABC"
    ''' and memos m1, m2 give "txtTenpo,0001,0000,0005,0001,00010,     ABC,m1,m2". Wider numbers
    ''' keep all their digits, and longer NewSet values are not cut.
    ''' </summary>
    Private Function fncMake1Line(ByVal udt項目Data As 項目) As String

        Dim strWork As String

        strWork = udt項目Data.strName
        strWork = strWork & "," & Format(udt項目Data.intLevel, "0000")
        strWork = strWork & "," & Format(udt項目Data.intInit, "0000")
        strWork = strWork & "," & Format(udt項目Data.intIndex, "0000")
        strWork = strWork & "," & Format(udt項目Data.intTabStop, "0000")
        strWork = strWork & "," & Format(udt項目Data.intFocus, "00000")
        strWork = strWork & "," & udt項目Data.strNewSet.PadLeft(8)
        strWork = strWork & "," & udt項目Data.strMemo1
        strWork = strWork & "," & udt項目Data.strMemo2

        Return strWork

    End Function


    ''' <summary>
    ''' Appends each *.mllay file found directly in strDirLabel, prefixed with two spaces.
    ''' Subfolders are not searched, the list is not cleared first, and a missing folder adds
    ''' nothing and raises no error.
    ''' </summary>
    Private Sub SetLayoutFiles(ByVal strDirLabel As String, ByVal lst As List(Of String))

        If My.Computer.FileSystem.DirectoryExists(strDirLabel) Then
            Dim fInfo As System.IO.FileInfo
            For Each f As String In My.Computer.FileSystem.GetFiles(strDirLabel, FileIO.SearchOption.SearchTopLevelOnly, "*.mllay")
                fInfo = My.Computer.FileSystem.GetFileInfo(f)
                lst.Add("  " & fInfo.Name)
            Next
        End If

    End Sub


#End Region


#Region "完全実施 ---------------------------------------------------------------------------------------"
    ''' <summary>
    ''' Returns the JAN codes, one per line, whose item record could not be read or updated; an
    ''' empty string means every eligible row succeeded. When gintSyohnTenpoLock is 1,
    ''' gobjSITZ.mudtKey.intTENPO is first set to 0, so these item calls, and any later use of that
    ''' key, carry store 0.
    ''' </summary>
    Private Function UpDate_Syohn() As String
        '' 商品のSSDATEをチェックする 全アクション対象者　単価を使用中のため項目を引数に追加するため行数２を行数として計算時に１を加えているためそのまま行数を渡す
        ''  更新が必要な場合 SSDATE,ESDATEを更新する 全アクション対象者
        ''  発注の入荷確定した行にてHKOSUを更新する  -->フラグを作りまとめて更新する

        Dim SSDATE, ESDATE As Integer
        Dim ZKOSU As Decimal

        Dim intRow As Integer

        Dim strError As String = ""
        Dim I As Integer


        If gintSyohnTenpoLock = 1 Then
            gobjSITZ.mudtKey.intTENPO = 0
        End If

        gobjCommDB.pfcGetSysdate()

        '単価を使用中の場合２行目のデータをSITREIRU  汎用部品を共通にするため2行目以降でd判断している

        For I = 0 To mrsMeisai.RowCount - 2
            intRow = I + 1

            ' Rows that are both marked for deletion and have intGYO 0 are skipped entirely and
            ' add nothing to the error list.
            If Not (gudtMeisai(intRow).intchkDelete = 1 AndAlso gudtMeisai(intRow).intGYO = 0) Then   '' 追加行かつ削除の場合　対象外
                If fncGet_SS_ES_DATE(gobjSITZ.mudtKey, gudtMeisai(intRow).lngJAN, SSDATE, ESDATE, ZKOSU) Then
                    With gudtMeisai(intRow)
                        ' Take ZKOSU after the read as 10, decKOSU 5 and decZKOSU_Old 3. For 区分 1
                        ' or 11, a kept row gives 10 - (5 - 3) = 8 and a deleted row gives 10 + 3
                        ' = 13. For other 区分 values the signs flip, giving 12 and 7. Every case
                        ' except a kept row under 1 or 11 sends 999 as SSDATE and intS_DATE + 999
                        ' as ESDATE. That one case sends whatever SSDATE and ESDATE held after
                        ' fncGet_SS_ES_DATE.
                        If gobjSITZ.mudtKey.intKUBN = 1 Or gobjSITZ.mudtKey.intKUBN = 11 Then
                            If genmMode = 処理Mode.削除 Or .intchkDelete = 1 Then
                                ZKOSU = ZKOSU + .decZKOSU_Old
                                SSDATE = 999
                                ESDATE = gobjSITZ.mudtKey.intS_DATE + 999
                            Else
                                ZKOSU = ZKOSU - (.decKOSU - .decZKOSU_Old)
                            End If
                        Else
                            If genmMode = 処理Mode.削除 Or .intchkDelete = 1 Then
                                ZKOSU = ZKOSU - .decZKOSU_Old
                                SSDATE = 999
                                ESDATE = gobjSITZ.mudtKey.intS_DATE + 999

                            Else
                                ZKOSU = ZKOSU + (.decKOSU - .decZKOSU_Old)
                                SSDATE = 999
                                ESDATE = gobjSITZ.mudtKey.intS_DATE + 999
                            End If
                        End If
                    End With

                    '' 入荷後の商品更新時は-99999にする
                    With gudtMeisai(intRow)
                        ' The -99999 replaces the computed count, so a row whose intHSDate is 0
                        ' never sends the arithmetic above.
                        If .intHSDate = 0 Or (.intchkDelete = 1 And .intGYO = 0) Then
                            ZKOSU = (-99999)
                        End If
                    End With


                    ' Any result other than 1 counts as a failure for that JAN.
                    If Not fncUpDate_SS_ES_DATE(gobjSITZ.mudtKey, gudtMeisai(intRow).lngJAN, SSDATE, ESDATE, ZKOSU) = 1 Then
                        strError &= gudtMeisai(intRow).lngJAN.ToString & vbCrLf
                    End If

                Else
                    strError &= gudtMeisai(intRow).lngJAN.ToString & vbCrLf
                End If
            End If
        Next

        Return strError

    End Function
#End Region


    Private Sub mrsMeisai_CellMouseEnter(ByVal sender As Object, ByVal e As GrapeCity.Win.MultiRow.CellEventArgs) Handles mrsMeisai.CellMouseEnter

    End Sub

    Private Sub btn全解除_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn全解除.Click

        Dim I As Integer

        For I = 0 To mrsMeisai.RowCount - 2
            mrsMeisai(I, "chkDelete").Value = 0
            gudtMeisai(I + 1).intchkDelete = 0
            subTotal_Mrs(True)
        Next

    End Sub

    ''' <summary>
    ''' Marks every posted row for deletion in the grid and in gudtMeisai, recalculating after each
    ''' row, so UpDate_Syohn then handles each of them as a deleted row.
    ''' </summary>
    Private Sub btn全取消_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn全取消.Click

        Dim I As Integer

        For I = 0 To mrsMeisai.RowCount - 2
            mrsMeisai(I, "chkDelete").Value = 1
            gudtMeisai(I + 1).intchkDelete = 1
            subTotal_Mrs(True)
        Next

    End Sub

#Region " システムコンポーメント キー関係設定"
    ''' <summary>
    ''' Fills CntHP slots 0-8 with the title from the loaded XML, program id, version, store,
    ''' terminal and operator, so mXml画面定義 must already be set by subXml_画面定義_Read. Slot 8 is the
    ''' one subTANTO_Get reads back; here it holds the plain number, without the five-digit padding
    ''' that subTANTO_OK applies. Each key control is tagged with its KeyCtrl value and stored in
    ''' mctrlKey slots 2 to 12.
    ''' </summary>
    Private Sub subInit_HeadPanel()
        With CntHP
            .mcntHP_Init()
            .mcntHP_NAME(0) = mXml画面定義.XmlTitle
            .mcntHP_NAME(1) = gstrPGMID
            .mcntHP_NAME(2) = "Ver " & Me.ProductVersion
            .mcntHP_NAME(3) = "店舗番号:"
            .mcntHP_NAME(4) = gintIni店舗.ToString()
            .mcntHP_NAME(5) = "端末番号:"
            .mcntHP_NAME(6) = gintIni端末.ToString()
            .mcntHP_NAME(7) = "担当者:"
            .mcntHP_NAME(8) = glngIni担当者.ToString()
        End With

        With Me
            .MaximizeBox = False
            .MinimizeBox = False
            .ControlBox = False
            .StartPosition = FormStartPosition.CenterScreen
            ' KeyPreview lets form-level key handlers see each keystroke before the focused
            ' control does.
            .KeyPreview = True
            .Text = " "
            .FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D

            .lblPrnTitle.BorderStyle = Windows.Forms.BorderStyle.None
            .lblPrinter.BorderStyle = Windows.Forms.BorderStyle.None
            .lbl処理区分.BorderStyle = Windows.Forms.BorderStyle.None

        End With

        'コントロールをキーコードとしてタグに埋め込み
        With Me
            .cboKUBUN.Tag = KeyCtrl.区分
            .chkItaku.Tag = KeyCtrl.委託仕入
            .chkPrint.Tag = KeyCtrl.伝票印刷

            .txtTenpo.Tag = KeyCtrl.店舗
            .txtSiire.Tag = KeyCtrl.仕入先
            .txtBiko.Tag = KeyCtrl.備考
            .txtTanto.Tag = KeyCtrl.担当者
            .txtSDate.Tag = KeyCtrl.処理日付
            .txtDDate.Tag = KeyCtrl.伝票日付
            .txtDenp.Tag = KeyCtrl.伝票番号
            .txtH_Denp.Tag = KeyCtrl.発注伝番
            '
            mctrlKey(2) = .cboKUBUN           '区分
            mctrlKey(3) = .chkItaku           '委託仕入区分
            mctrlKey(4) = .chkPrint           '伝票印刷区分
            '
            mctrlKey(5) = .txtTenpo           '店舗
            mctrlKey(6) = .txtSiire           '仕入先
            mctrlKey(7) = .txtBiko            '備考
            mctrlKey(8) = .txtTanto           '担当者
            mctrlKey(9) = .txtSDate           '処理日付
            mctrlKey(10) = .txtDDate          '伝票日付
            mctrlKey(11) = .txtDenp           '伝票番号
            mctrlKey(12) = .txtH_Denp         '発注伝票番号

        End With

    End Sub
#End Region

#Region " システムコンポーメント Ｆキー Function設定"
    ''' <summary>
    ''' Resets CntFP and defines label, caption and colours for keys 1, 3, 5-9, 11-13, 15 and 17,
    ''' then copies flags 1 to 24 back into blnFkeyUse, which therefore needs an upper bound of at
    ''' least 24. Of the keys set here, only 1, 13, 15 and 17 start enabled; 3 and 12 wait for
    ''' sub処理区分Fkey設定. Slots this code does not set keep what mcntFP_Init left, and slot 0 is set
    ''' but not copied.
    ''' </summary>
    Private Sub subInit_FuncPanel(ByRef blnFkeyUse() As Boolean)
        Dim intWork As Integer

        With CntFP
            .mcntFP_Init()
            .mcntFPintF_FUNC(0) = True
            .mcntFPintF_FUNC(1) = True                  '終　了
            .mcntFPstrL_NAME(1) = "F1"
            .mcntFPstrB_NAME(1) = "終了"
            .mcntFPcolBColor(1) = Color.LightCoral
            .mcntFPcolFColor(1) = Color.Black

            .mcntFPintF_FUNC(3) = False                  'フリー(中　止)
            .mcntFPstrL_NAME(3) = "F3"
            .mcntFPstrB_NAME(3) = "中止"
            .mcntFPcolBColor(3) = Color.LightPink
            .mcntFPcolFColor(3) = Color.Red

            .mcntFPintF_FUNC(5) = False                  'フリー
            .mcntFPstrL_NAME(5) = "F5"
            .mcntFPstrB_NAME(5) = ""
            .mcntFPcolBColor(5) = gcolBフリー
            .mcntFPcolFColor(5) = gcolFフリー

            .mcntFPintF_FUNC(6) = False                 '新　規
            .mcntFPstrL_NAME(6) = "F6"
            .mcntFPstrB_NAME(6) = "新規"
            .mcntFPcolBColor(6) = gcolB新規
            .mcntFPcolFColor(6) = gcolF新規

            .mcntFPintF_FUNC(7) = False                 '変　更
            .mcntFPstrL_NAME(7) = "F7"
            .mcntFPstrB_NAME(7) = "変更"
            .mcntFPcolBColor(7) = gcolB変更
            .mcntFPcolFColor(7) = gcolF変更

            .mcntFPintF_FUNC(8) = False                 '削　除
            .mcntFPstrL_NAME(8) = "F8"
            .mcntFPstrB_NAME(8) = "削除"
            .mcntFPcolBColor(8) = gcolB削除
            .mcntFPcolFColor(8) = gcolF削除

            .mcntFPintF_FUNC(9) = False                 '印　字
            .mcntFPstrL_NAME(9) = "F9"
            .mcntFPstrB_NAME(9) = "印刷"
            .mcntFPcolBColor(9) = gcolB印字
            .mcntFPcolFColor(9) = gcolF印字

            .mcntFPintF_FUNC(11) = False                '検　索
            .mcntFPstrL_NAME(11) = "F11"
            .mcntFPstrB_NAME(11) = "検索"
            .mcntFPcolBColor(11) = Color.LightGray
            .mcntFPcolFColor(11) = Color.Black

            .mcntFPintF_FUNC(12) = False                '実　行
            .mcntFPstrL_NAME(12) = "F12"
            .mcntFPstrB_NAME(12) = "実行"
            .mcntFPcolBColor(12) = Color.WhiteSmoke
            .mcntFPcolFColor(12) = Color.DarkGreen

            .mcntFPintF_FUNC(13) = True                ' Alt + F1
            .mcntFPstrL_NAME(13) = "F1 "
            .mcntFPstrB_NAME(13) = "担当者"
            .mcntFPcolBColor(13) = Color.LightGray
            .mcntFPcolFColor(13) = Color.Black

            .mcntFPintF_FUNC(15) = True                 ' Alt + F3   印刷設定
            .mcntFPstrL_NAME(15) = "F3 "
            .mcntFPstrB_NAME(15) = "印刷ｸﾘｱ"
            .mcntFPcolBColor(15) = Color.LightPink
            .mcntFPcolFColor(15) = Color.Red

            .mcntFPintF_FUNC(17) = True                 ' Alt + F5
            .mcntFPstrL_NAME(17) = "F5 "
            .mcntFPstrB_NAME(17) = "設定"
            .mcntFPcolBColor(17) = Color.LightGray
            .mcntFPcolFColor(17) = Color.Black

            For intWork = 1 To 24
                blnFkeyUse(intWork) = .mcntFPintF_FUNC(intWork)
            Next intWork
        End With
    End Sub
#End Region

#Region " MRSプロパティセット処理 --------------------------------------------------"
    ''' <summary>
    ''' 予約発注で使用している設定を共通にセットする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSet_MrsPropaty()

        ' Both gradient colours are the same, so alternate rows show a flat tint. Enter is
        ' registered to move to the next cell, editing starts on a keystroke or shortcut, and
        ' users cannot add rows through the grid.
        With mrsMeisai
            .AlternatingRowsDefaultCellStyle.GradientColors = New Color() { _
                Color.FromArgb(192, 255, 255), _
                Color.FromArgb(192, 255, 255)}
            .AlternatingRowsDefaultCellStyle.GradientDirection = CType(2, GrapeCity.Win.MultiRow.GradientDirection)
            .AlternatingRowsDefaultCellStyle.GradientStyle = CType(2, GrapeCity.Win.MultiRow.GradientStyle)
            'Enterでの挙動定義
            .ShortcutKeyManager.Register(GrapeCity.Win.MultiRow.SelectionActions.MoveToNextCell, Keys.Enter)
            .EditMode = GrapeCity.Win.MultiRow.EditMode.EditOnKeystrokeOrShortcutKey         ' 入力モード使用
            .AllowUserToAddRows = False                                     ' 新規入力行を削除

        End With

    End Sub

#End Region

#Region "XMLファイルに記載された、各コントロールのプロパティ設定 読込"
    ''' <summary>
    ''' XMLファイルに記載された、各コントロールのプロパティ設定 読込
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subXml_画面定義_Read()

        Dim objSR As StreamReader
        ' The file path is built by plain concatenation, so one of the two parts must supply the
        ' separator; the text is read with Encoding.Default, the platform default encoding.
        Dim filePath As String = gstrAPL_PATH & C_FILE_MyXML

        ' XmlSerializerの作成(シリアル化したいオブジェクトの型を指定
        Dim objXS As New XmlSerializer(GetType(XmlData))

        Try

            '読み込むファイルを開く
            objSR = New StreamReader(filePath, System.Text.Encoding.Default)

            ' A failure in opening or reading the file or in the two setup calls that follow
            ' closes the reader and ends the program.
            mXml画面定義 = CType(objXS.Deserialize(objSR), XmlData)

            objSR.Close()

            ' These two calls run only after deserialization succeeded and the reader was closed,
            ' so they always see the newly loaded mXml画面定義.
            subXml_to_項目Data()

            Call sub画面項目セット処理()

        Catch ex As Exception

            ' objSR is still Nothing if the StreamReader constructor itself threw, hence the check
            ' before closing.
            If objSR IsNot Nothing Then objSR.Close()
            ' After the message, End terminates the process at once, and the form's closing events
            ' do not run.
            MessageBox.Show("運用設定情報の取得エラー" & vbNewLine _
                            & "プログラムを終了します", "確認", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End

        End Try

    End Sub

#End Region


End Class
