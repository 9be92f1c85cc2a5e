' Validates product rows on the supplier-slip entry form and loads existing purchase slips (held
' in gobjSITZ) or order slips (held in gobjHACY) into the shared detail array gudtMeisai and the
' screen. gudtMeisai is indexed from 1 while grid rows start at 0, so a grid row n is stored at
' gudtMeisai(n + 1). A purchase slip is chosen with fnc検索_FrmDENP_GET, counted through
' fncGetDenpCount and read by fncGet_1仕入伝票, then shown by sub表示_1仕入伝票. An order slip goes through
' fncGet_1発注伝票, which uses fncCheck同一発注日 when no date was given, and is shown by subDisp_1発注伝票.
' Each loader writes its object's mudtKey before calling the class's read methods, and the display
' routines lock the header fields that form the key.
Option Explicit On
Option Strict On
Imports System.Globalization    'CultureInfoを使用するのに必要

Partial Public Class frmH0322MT
    Inherits System.Windows.Forms.Form

    ' 商品マスター存在チェック状態

#Region "入出力項目チェック処理"

    ''' <summary>
    ''' Looks up the newest product-master record for the row's product number, maker and supplier.
    ''' It returns 1 when found, 0 when not found and -1 on error. On a hit it writes department,
    ''' tax type and name, and usually prices, into gudtMeisai(intMRow + 1), so intMRow is the
    ''' 0-based grid row. The company and maker are concatenated into the SQL; the store, product
    ''' number and supplier are bound as parameters.
    ''' </summary>
    Public Function CheckHinban(ByVal strHinban As String, ByVal intMRow As Integer) As Integer

        Dim cmdDB As New Oracle.DataAccess.Client.OracleCommand
        Dim drDB As Oracle.DataAccess.Client.OracleDataReader : drDB = Nothing
        Dim strSQL As String = ""

        ' The result stays 0 when Read finds no row.
        CheckHinban = 0

        strSQL = " select "
        strSQL &= "   NVL(A.CD      ,0  ) as JAN   "
        strSQL &= "  ,NVL(A.NM      ,' ') as NM    "
        strSQL &= "  ,NVL(A.BUMON   ,0  ) as BUMON "
        strSQL &= "  ,NVL(A.SIRTAX  ,0  ) as SIRTAX"
        strSQL &= "  ,NVL(A.DKIN    ,0  ) as DKIN  "
        strSQL &= "  ,NVL(A.DKINS   ,0  ) as DKINS "
        strSQL &= "  ,NVL(A.UKIN    ,0  ) as UKIN  "
        strSQL &= "  ,NVL(A.UKINS   ,0  ) as UKINS "
        strSQL &= "  ,NVL(A.TEIKA   ,0  ) as TEIKA "

        strSQL &= " from SYOHN A "

        strSQL &= " where "
        strSQL &= "       A.KAISYA  = " & gintIni会社
        strSQL &= "   and A.DELDATE = 0 "

        ' With the lock flag at 0 the search is limited to the store typed on screen; otherwise
        ' only store-0 records match. The TENPO parameter is added under the same test, so the
        ' placeholder and its parameter always appear together.
        If gintSyohnTenpoLock = 0 Then
            strSQL &= "   and A.TENPO   = :TENPO"
        Else
            strSQL &= "   and A.TENPO   = 0"
        End If

        strSQL &= "   and A.HINBAN = :HINBAN"
        ' The maker comes from the row itself, so intMAKER must already be set in
        ' gudtMeisai(intMRow + 1) before this call.
        strSQL &= "   and A.MAKER = " & gudtMeisai(intMRow + 1).intMAKER.ToString
        strSQL &= "   and A.SIIRE = :SIIRE"

        ' Only the first row is read, so sorting by SETDATE descending makes the most recently set
        ' record win when several match.
        strSQL &= "   order by SETDATE desc"

        Try

            With cmdDB
                .CommandText = strSQL
                .Connection = gobjCommDB.mcnnMate
                ' Parameters are bound by name, so leaving out TENPO does not shift HINBAN and
                ' SIIRE to the wrong placeholders.
                .BindByName = True
                If gintSyohnTenpoLock = 0 Then
                    .Parameters.Add("TENPO", Me.txtTenpo.Text)
                End If
                ' A Nothing product number is sent as an empty string.
                .Parameters.Add("HINBAN", If(strHinban, ""))
                .Parameters.Add("SIIRE", Me.txtSiire.Text)
            End With

            drDB = cmdDB.ExecuteReader

            If drDB.Read Then
                CheckHinban = 1

                With gudtMeisai(intMRow + 1)
                    .intBUMON = CInt(drDB("BUMON"))
                    .intTAXKUBN = CInt(drDB("SIRTAX"))
                    .strNAME = drDB("NM").ToString

                    ' When this global flag is True, Exit Try leaves the five price fields of the
                    ' row as they were. The function still returns 1, and the Finally block still
                    ' closes the reader.
                    If gbln開成商事 = True Then
                        '伝票検索後ショートカットキー処理の時は
                        '金額項目の入力をさせないように
                        Exit Try
                    End If

                    .decDKIN = CDec(drDB("DKIN"))
                    .decDKINS = CDec(drDB("DKINS"))
                    .decUKIN = CDec(drDB("UKIN"))
                    .decUKINS = CDec(drDB("UKINS"))
                    .decTEIKA = CDec(drDB("TEIKA"))
                End With

            End If

        Catch exp As Exception
            ' The SQL text is logged. Returning -1 lets callers tell a failed lookup apart from a
            ' product that was not found.
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
            CheckHinban = -1

        Finally
            ' The reader is closed and the command disposed on every path, including after Exit
            ' Try and after an exception.
            If Not drDB Is Nothing Then
                If drDB.IsClosed = False Then
                    drDB.Close()
                End If
            End If
            cmdDB.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Scans the detail rows for a comma or single quote in the product number, name, colour name
    ''' and size name, in that order. It stops at the first field that has one, shows a message
    ''' naming the row, and returns that row number. It returns 0 when every row passes. Along the
    ''' way it replaces Nothing with an empty string, so fields in rows checked before a failure are
    ''' already normalised.
    ''' </summary>
    Private Function CheckErrChar() As Integer

        Dim arrDelim() As Char = {","c, "'"c}
        Dim strMsg As String = ""
        Dim intRow As Integer


        ' The loop runs from 0 to RowCount - 2 and maps to rows 1 through RowCount - 1, so the
        ' last grid row is not checked. For example, RowCount 5 checks gudtMeisai(1) to
        ' gudtMeisai(4).
        For intCntI As Integer = 0 To mrsMeisai.RowCount - 2

            intRow = intCntI + 1

            '品番
            If gudtMeisai(intRow).strHINBAN Is Nothing Then

                ' An empty string stands in for Nothing so that later string operations on the
                ' field do not fail.
                gudtMeisai(intRow).strHINBAN = ""

            ElseIf gudtMeisai(intRow).strHINBAN.IndexOfAny(arrDelim) > -1 Then

                strMsg = intRow.ToString & "行目の［ 品番 ］に使用出来ない文字（ , や ' ）が含まれています。" & _
                         "　処理を中止します。"

                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return (intRow)

            End If

            '商品名称
            If gudtMeisai(intRow).strNAME Is Nothing Then

                gudtMeisai(intRow).strNAME = ""

            ElseIf gudtMeisai(intRow).strNAME.IndexOfAny(arrDelim) > -1 Then

                strMsg = intRow.ToString & "行目の［ 商品名称 ］に使用出来ない文字（ , や ' ）が含まれています。" & _
                         "　処理を中止します。"

                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return (intRow)

            End If

            'カラー
            If gudtMeisai(intRow).strCOLONAME Is Nothing Then

                gudtMeisai(intRow).strCOLONAME = ""

            ElseIf gudtMeisai(intRow).strCOLONAME.IndexOfAny(arrDelim) > -1 Then

                strMsg = intRow.ToString & "行目の［ カラー ］に使用出来ない文字（ , や ' ）が含まれています。" & _
                         "　処理を中止します。"

                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return (intRow)

            End If

            'サイズ
            If gudtMeisai(intRow).strSIZENAME Is Nothing Then

                gudtMeisai(intRow).strSIZENAME = ""

            ElseIf gudtMeisai(intRow).strSIZENAME.IndexOfAny(arrDelim) > -1 Then

                strMsg = intRow.ToString & "行目の［ サイズ ］に使用出来ない文字（ , や ' ）が含まれています。" & _
                         "　処理を中止します。"

                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return (intRow)

            End If
        Next

        Return (0)
    End Function


    ''' <summary>
    ''' 商品マスター スプレッドを検索して、同一JANがあればそれを採用する。
    ''' </summary>
    ''' <param name="intCheckIndex">チェックするインデックス</param>
    ''' <returns>同一JANがあればその値、なければ-1を返す。</returns>
    ''' <remarks></remarks>
    Private Function fncGetSameJanFromMrs(ByVal intCheckIndex As Integer) As Long
        '前の行から同一JANがないか探す
        Dim udtCheckMeisai As clsSITZ.ClsSITZ.Data_M = gudtMeisai(intCheckIndex)

        ' The flags are reset for each earlier row. A row matches only when maker, product number,
        ' colour and size are all equal and the row is not marked deleted.
        Dim blnColorEqual As Boolean
        Dim blnSizeEqual As Boolean

        ' Only rows before intCheckIndex are searched, and the first match wins. With
        ' intCheckIndex = 1 the loop does not run and the result is -1.
        For intCntI As Integer = 1 To intCheckIndex - 1
            With gudtMeisai(intCntI)
                blnColorEqual = False
                blnSizeEqual = False

                ' Colour is compared by name or by number, depending on the global flag; size
                ' works the same way below.
                If gblnColorNameType = True Then
                    If .strCOLONAME = udtCheckMeisai.strCOLONAME Then blnColorEqual = True
                Else
                    If .intCOLONO = udtCheckMeisai.intCOLONO Then blnColorEqual = True
                End If

                If gblnSizeNameType = True Then
                    If .strSIZENAME = udtCheckMeisai.strSIZENAME Then blnSizeEqual = True
                Else
                    If .intSIZENO = udtCheckMeisai.intSIZENO Then blnSizeEqual = True
                End If

                If .intMAKER = udtCheckMeisai.intMAKER Then
                    If .strHINBAN = udtCheckMeisai.strHINBAN Then
                        If blnColorEqual Then
                            If blnSizeEqual Then
                                ' Rows whose intchkDelete is not 0 are skipped, even when every
                                ' key field matches.
                                If .intchkDelete = 0 Then
                                    ' In JAN mode 2, department, DKIN and UKIN must also be equal.
                                    ' A row that matches the product but has a different price
                                    ' therefore does not lend its JAN.
                                    If gintJan2Type = 2 Then
                                        If .intBUMON = udtCheckMeisai.intBUMON And .decDKIN = udtCheckMeisai.decDKIN And .decUKIN = udtCheckMeisai.decUKIN Then
                                            Return .lngJAN
                                        End If
                                    Else
                                        Return .lngJAN
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End With
        Next

        ' -1 tells the caller that no earlier row has a usable JAN.
        Return -1

    End Function

#End Region

#Region "F11 検索処理"

    '******************************************************
    '　仕入伝票
    '******************************************************
    Private Function fncGet_1仕入伝票(ByVal blnFullKey As Boolean) As Boolean

        Dim strMsg As String = ""
        Dim blnFound As Boolean = False
        Dim intDenpCount As Integer

        ' Only a count of exactly 1 lets loading go ahead. A negative count means the check
        ' failed, 0 means no such slip, and more than 1 means the key is ambiguous and the user
        ' must pick the slip through F11.
        intDenpCount = fncGetDenpCount(blnFullKey)

        If intDenpCount < 0 Then

            strMsg = "伝票番号のチェック エラー。"

        End If

        If intDenpCount = 0 Then

            strMsg = "この仕入伝票はありません。"

        End If

        If intDenpCount > 1 Then

            strMsg = "この仕入伝票は複数あります。  F11 検索 で選択して下さい。"

        End If

        ' Each error case shares one message box and returns False before anything is read.
        If strMsg <> "" Then

            strMsg += vbCrLf & "     処理を中止します"

            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Return False
        End If

        ' The sequence read and then the data read both use the key that fncGetDenpCount left in
        ' gobjSITZ.mudtKey. The data read runs only when the sequence read succeeds, so the result
        ' is True only when both succeed.
        blnFound = gobjSITZ.FncSITZ_SEQ_Get

        If blnFound = True Then

            blnFound = gobjSITZ.FncSITZ_DATA_Get

        End If

        Return blnFound

    End Function


    '******************************************************
    '　仕入伝票（表示）
    '******************************************************
    Private Sub sub表示_1仕入伝票()
        Dim strMsg As String = ""

        ' The detail arrays are rebuilt with ReDim, which drops the old rows. They get the read
        ' count plus five extra slots, and the slip rows are copied in starting at index 0.
        gintReadMax = gobjSITZ.mintM_Read_Max

        '頭に追加する分を足す
        ReDim gudtMeisai(gintReadMax + 5)
        ReDim gudtIniValue(gintReadMax + 5)

        'DBから読み込み
        gobjSITZ.mudtM.CopyTo(gudtMeisai, 0)

        With Me

            ' This reverses the combo-to-category mapping used elsewhere: index + 1, plus 8 when
            ' above 2. Category 11 goes back to index 2, and category 1 goes to index 0.
            If gobjSITZ.mudtKey.intKUBN >= 10 Then
                .cboKUBUN.SelectedIndex = gobjSITZ.mudtKey.intKUBN - 9
            Else
                .cboKUBUN.SelectedIndex = gobjSITZ.mudtKey.intKUBN - 1
            End If

            ' Any nonzero flag value ticks the box.
            .chkItaku.Checked = CBool(gobjSITZ.mudtT.intITAK)
            .chkPrint.Checked = CBool(gobjSITZ.mudtT.intDENPR)
            .txtBiko.Text = gobjSITZ.mudtT.strMEMO

            ' The date is stored as an 8-digit integer. The format mask puts slashes after the
            ' fourth and sixth digits.
            .txtSDate.Text = Format(gobjSITZ.mudtKey.intS_DATE, "0000/00/00")

            .txtDDate.Text = Format(gobjSITZ.mudtKey.intDDATE, "0000/00/00")

            'Tantoは、すべてに(保留)記載されている
            .txtTanto.Text = gudtMeisai(1).lngTANTO.ToString
            ' The person in charge is taken from detail row 1 only.
            .lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, gudtMeisai(1).lngTANTO)

            .txtSiire.Text = gobjSITZ.mudtKey.intSIIRE.ToString

            ' An unknown supplier is shown as unregistered with a red label, but the slip still
            ' loads.
            If fncGetSiireInfo(gobjSITZ.mudtKey.intSIIRE) = False Then
                .lblSiireNM.Text = "未登録"
                .lblSiireNM.BackColor = Color.Red
            End If


            '店舗
            .txtTenpo.Text = gobjSITZ.mudtKey.intTENPO.ToString
            .lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gobjSITZ.mudtKey.intTENPO)

        End With

        '伝票コントロールブレイク用
        mintReadDenp = gobjSITZ.mudtKey.intDENP


        ' When either lock check returns True, the routine stops after the header fields are
        ' filled. The grid is not drawn, and the key fields stay editable.
        If CheckLockSDate() = True Then Exit Sub
        If CheckLockDDate() = True Then Exit Sub

        ' The grid is filled before the totals are shown and recalculated.
        subDisp_MrsGrid(gintReadMax, False)
        sub表示_合計項目(gobjSITZ.mudtT)

        'GridのActive,FocusCellTopLeftはSubRowCount(Me.intCalLen)の後に設定する。
        subTotal_Mrs(False)

        ' The key fields are disabled so the loaded slip's key cannot be changed while it is
        ' edited.
        With Me
            .cboKUBUN.Enabled = False
            .txtTenpo.Enabled = False
            .cboTenpo.Enabled = False
            .txtSiire.Enabled = False
            .cboSiire.Enabled = False
            .txtSDate.Enabled = False

            .chkItaku.Enabled = False

            ' In tab-order mode 1 the slip number is locked as well.
            If gintTabOrder = 1 Then
                .txtDenp.Enabled = False
            End If

        End With

        Call sub処理区分Fkey設定(genmMode)
        lblTDkei.ForeColor = Color.Black
        lblTDkei.Refresh()

        ' Modify mode sends focus to the grid. Delete mode also locks the dates and the slip
        ' number, and prompts the user to press F12 to delete.
        Select Case genmMode

            Case 処理Mode.変更

                mrsMeisai.Focus()

            Case 処理Mode.削除

                '*** 処理区分＝３(削除) の時の処理 ********************************
                '処理日付・伝票番号を入力出来ないようにさせる
                Me.txtDDate.Enabled = False
                Me.txtDenp.Enabled = False
                'Ｆｋｅｙメッセージ
                Me.CntFP.mcntFPstrMsg = " F12実行で、この伝票を削除します。"
                Me.CntFP.cntsubFP_Disp(5)
                Me.CntFP.cntsubFP_Focus(12)

        End Select

    End Sub

    '******************************************************
    '　仕入伝票　検索
    '******************************************************
    Private Function fnc検索_FrmDENP_GET(ByVal genmMode As 処理Mode, ByRef intS_DATE As Integer) As Boolean

        ' Shows the shared slip-selection dialog and copies the chosen slip into the screen. It
        ' returns True only when a slip was chosen and its category is allowed in this mode. The
        ' parameter genmMode hides the form member of the same name inside this function.
        ' intS_DATE is set only in new mode.
        Dim blnSelected As Boolean = False
        Dim strMsg As String
        Dim strMsg2 As String

        '区分の設定
        Dim intKubun As Integer
        ' The combo index maps to a category as follows: 0 to 1, 1 to 2, 2 to 11 and 3 to 12.
        intKubun = (Me.cboKUBUN.SelectedIndex + 1)
        If intKubun > 2 Then intKubun += 8


        ' The dialog object is reused between calls, so every input is set again before each
        ' display.
        With mobjDENP_Get

            .mcnnMate = gobjCommDB.mcnnMate

            .gintInMode = 1                                   'モード
            .gintInDenpNo = CInt(IIf(genmMode = 処理Mode.新規, 33, 37))
            .gintInIKaisya = gintIni会社                    '会社
            .gintIn区分 = intKubun '文字列で指定可。LIKE検索
            .gintIn処理日付 = 0      '参照のみで  '仕入区中の処理日付
            .gintIn伝票日付 = 0  '
            .gintIn店舗 = fncCheck_CInt(Me.txtTenpo.Text)
            .glngIn担当者 = 0L
            .gintIn伝票番号 = 0
            .gintIn仕入先 = fncCheck_CInt(Me.txtSiire.Text)
        End With

        'DENP_GETの実行
        mobjDENP_Get.ShowDialog()
        Me.Refresh()        '２回目からフレームが画面途中で描画されるから

        ' A False out-flag means the dialog was closed without a selection, and the function
        ' returns False.
        If mobjDENP_Get.gblnOutFlag = True Then

            With mobjDENP_Get


                'Get伝票番号
                If genmMode = 処理Mode.新規 Then

                    ' In new mode an order slip is chosen, and only category 1 is accepted. Its
                    ' number goes to txtH_Denp, and its processing date is returned through
                    ' intS_DATE for fncGet_1発注伝票.
                    If .gintOut区分 = 1 Then
                        'OK  処理開始から
                    Else
                        strMsg = "発注伝票からの処理は 仕入(区分01）のみです。" & vbNewLine & _
                                 "この発注伝票は処理対象外です。"

                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        Return False
                    End If

                    Me.txtTenpo.Text = .gintOut店舗.ToString
                    Me.txtSiire.Text = .gintOut仕入先.ToString
                    Me.txtH_Denp.Text = .gintOut伝票番号.ToString

                    intS_DATE = .gintOut処理日付

                Else    '新規 以外

                    ' In other modes categories 3 and 4 are refused. For the rest, the full key,
                    ' including the sequence number, is written into gobjSITZ.mudtKey for the
                    ' later load.
                    If .gintOut区分 = 3 Or .gintOut区分 = 4 Then

                        strMsg2 = "値引（区分03）及び 売変（区分04）の伝票は参照出来ません。" & vbNewLine & _
                                  "アプリケーション (MT0312) をご使用下さい。"

                        MessageBox.Show(strMsg2, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        Return False
                    End If

                    Me.txtTenpo.Text = .gintOut店舗.ToString
                    Me.txtSiire.Text = .gintOut仕入先.ToString
                    Me.txtDenp.Text = .gintOut伝票番号.ToString

                    Me.txtSDate.Text = Format(.gintOut処理日付, "0000/00/00")        '処理日付
                    Me.txtDDate.Text = Format(.gintOut伝票日付, "0000/00/00")        '伝票日付

                    gobjSITZ.mintKaisya = gintIni会社
                    gobjSITZ.mudtKey.intKAISYA = gintIni会社
                    gobjSITZ.mudtKey.intS_DATE = .gintOut処理日付
                    gobjSITZ.mudtKey.intTENPO = .gintOut店舗
                    gobjSITZ.mudtKey.intKUBN = .gintOut区分
                    gobjSITZ.mudtKey.intSIIRE = .gintOut仕入先
                    gobjSITZ.mudtKey.intDDATE = .gintOut伝票日付
                    gobjSITZ.mudtKey.intDENP = .gintOut伝票番号
                    gobjSITZ.mudtKey.intSEQ = .gintOut連番

                End If
            End With

            blnSelected = True

        End If

        Return blnSelected

    End Function


#Region "マスター検索"
    '************************************************************
    '　マスター検索
    '************************************************************
    Private Function fnc検索ByMasterGet(ByVal intMaster As Integer _
                                        , Optional ByVal lblNM As Label = Nothing _
                                        ) As Long

        ' Returns the selected code, or -1 when the dialog is cancelled.
        Dim lngMst_cd As Long = -1

        ' gFrmMs_Get is shared, so both search conditions are cleared before each use.
        With gFrmMs_Get
            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0
            .mblnInCond2_Flag = False
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0

            ' A negative intMaster picks the master by its absolute value. The sign is kept for
            ' the branch after the dialog, where -14 is handled on its own.
            If intMaster < 0 Then
                .mintInMaster = (intMaster * -1)
            Else
                .mintInMaster = intMaster
            End If

            .mintInKaisya = gintIni会社

            ' Codes 131, 133, 136 and 138 are sent to master 13, each with its own sub value.
            Select Case .mintInMaster
                Case 3  '店舗マスター
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "店舗:"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 999

                Case 5  '分類マスター
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "分類:"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 9999

                Case 8  '仕入先
                    .mblnInCond1_Flag = True                    ' 2014/02/13 ***
                    .mstrInCond1_Name = "仕入先:"             ' 2014/02/13 ***
                    .mlngInCond1_From = 1
                    .mlngInCond1_To = 999999

                Case 131                            'ブロックマスター    
                    .mintInMaster = 13              'MasterNo
                    .mintInMasterSub = 0            '区分
                    .mlngInCond1_From = 100
                    .mlngInCond1_To = 199
                    .mlngInCond2_From = 0
                    .mlngInCond2_To = 0

                Case 136 '内消区分 2015.03.20
                    .mintInMaster = 13              'MasterNo
                    .mintInMasterSub = 6            '区分
                Case 133 '区分 2015.03.20
                    .mintInMaster = 13              'MasterNo
                    .mintInMasterSub = 3            '区分
                Case 138 '備考1 2015.05.20
                    .mintInMaster = 13              'MasterNo
                    .mintInMasterSub = 8            '区分
            End Select

            ' The dialog is made taller when condition fields are shown: 500 for one condition and
            ' 525 for two.
            If .mblnInCond1_Flag = True Then
                .Height = 500
                If .mblnInCond2_Flag = True Then
                    .Height = 525
                End If
            End If
        End With

        ' mblnChk_Cancel stays True only while the modal dialog is open.
        mblnChk_Cancel = True
        gFrmMs_Get.ShowDialog()
        mblnChk_Cancel = False

        With gFrmMs_Get
            If .mblnOutFlag = True Then
                ' This branches on the original, signed intMaster. -14 puts the code into name
                ' slot 8 and reloads the person in charge. Codes 9, 5, 133, 136 and 138 keep focus
                ' where it is. Every other code, including 131, moves focus to the next control.
                Select Case intMaster
                    Case -14    'SK_STAF担当者マスターの時

                        CntHP.mcntHP_NAME(8) = .mlngOutCD.ToString
                        subTANTO_Get(True)

                    Case 9, 5, 133, 136, 138 '2015.03.20 区分 内消区分 2015.05.20　備考1を追加

                    Case Else
                        'paint-コード表 連続入力用
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End Select

                lngMst_cd = .mlngOutCD

                ' When a label was passed in, it gets the selected name with trailing spaces
                ' removed.
                If lblNM Is Nothing = False Then

                    lblNM.Text = .mstrOutNM.TrimEnd
                End If

            End If
        End With

        Return lngMst_cd

    End Function
#End Region

#End Region

#Region "伝票番号のチェック"
    '----------------------------------------------------------------------------
    '　機能：伝票番号のチェックを行う（同キー数を返す）
    '　引数：blnFullKey = True （伝票日付もキーに含める）
    '　戻値：intCount = -1 （エラー）
    '               >= 0 （正常終了）
    '----------------------------------------------------------------------------
    Private Function fncGetDenpCount(ByVal blnFullKey As Boolean) As Integer

        Dim intKUBN As Integer      '区分（画面）
        Dim intS_DATE As Integer    '処理日付（画面）
        Dim intDDATE As Integer     '伝票日付（画面）

        ' Builds gobjSITZ.mudtKey from the screen and returns the number of stored slips that
        ' match it. The category mapping is the same as in the selection dialog.
        intKUBN = (Me.cboKUBUN.SelectedIndex + 1)
        intS_DATE = fncCheck_CInt(Me.txtSDate.Text)
        intDDATE = fncCheck_CInt(Me.txtDDate.Text)

        If intKUBN > 2 Then intKUBN += 8

        gobjSITZ.mintKaisya = gintIni会社

        With gobjSITZ.mudtKey
            .intKAISYA = gintIni会社
            ' The processing date is part of the key only when this global flag is True; otherwise
            ' it is 0.
            If gbln開成商事 = True Then
                .intS_DATE = intS_DATE
            Else
                .intS_DATE = 0
            End If

            .intTENPO = fncCheck_CInt(Me.txtTenpo.Text)
            .intKUBN = intKUBN
            .intSIIRE = fncCheck_CInt(Me.txtSiire.Text)
            ' The slip date is part of the key only when blnFullKey is True.
            .intDDATE = CInt(IIf(blnFullKey = True, intDDATE, 0))
            .intDENP = fncCheck_CInt(Me.txtDenp.Text)

            ' In tab-order mode 1 only company, category and slip number remain in the key.
            If gintTabOrder = 1 Then
                .intS_DATE = 0
                .intTENPO = 0
                .intSIIRE = 0
                .intDDATE = 0
            End If
        End With

        ' The return value comes straight from the check, so -1, 0 and larger counts reach
        ' fncGet_1仕入伝票 unchanged.
        fncGetDenpCount = gobjSITZ.FncSITZ_Check_SEQ()

    End Function
#End Region

#Region "発注伝票"
    '******************************************************
    '　発注伝票
    '******************************************************
    Private Function fncGet_1発注伝票(ByVal intS_DATE As Integer _
                                        , Optional ByVal intHTenpo As Integer = 0 _
                                    ) As Boolean

        Dim strMsg As String = ""
        Dim blnFound As Boolean = False
        Dim intS_Tenpo As Integer
        Dim intS_Siire As Integer

        ' With intS_DATE = 0, store and supplier are also set to 0, so the order slip is searched
        ' by number only. A positive intHTenpo still overrides the store in that case.
        intS_Tenpo = fncCheck_CInt(Me.txtTenpo.Text)
        intS_Siire = fncCheck_CInt(Me.txtSiire.Text)
        gobjHACY.mintKaisya = gintIni会社
        With gobjHACY.mudtKey
            .intKAISYA = gintIni会社
            .intS_DATE = intS_DATE
            .intTENPO = CInt(IIf(intS_DATE = 0, 0, intS_Tenpo))
            If intHTenpo > 0 Then
                .intTENPO = intHTenpo
            End If
            .intKUBN = 1
            .intSIIRE = CInt(IIf(intS_DATE = 0, 0, intS_Siire))
            .intDENP = fncCheck_CInt(Me.txtH_Denp.Text)
        End With
        ' When this read fails, the function returns False without a message.
        blnFound = gobjHACY.FncHACYU_DATA_Get(0)

        If blnFound = True Then

            ' A search without a date can match the same number on several dates. fncCheck同一発注日
            ' confirms that the rows read form a single slip.
            If intS_DATE = 0 Then

                If fncCheck同一発注日(gobjHACY) = False Then

                    strMsg = "この発注伝票番号は複数あります。" & vbNewLine & _
                                     "    検索で選択して下さい。"

                    MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Return False
                End If
            End If

            ' A read that succeeds but returns no detail rows is treated as a missing slip.
            If gobjHACY.mintM_Read_Max <= 0 Then

                strMsg = "この発注伝票はありません。" & vbNewLine & _
                                     "    処理を中止します"

                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Return False

            End If

        End If

        Return blnFound

    End Function


    '******************************************************
    '　発注伝票（表示）
    '******************************************************
    Private Sub subDisp_1発注伝票()

        Dim strMsg As String = ""

        ' The order rows are moved into gudtMeisai before the header fields below read
        ' gudtMeisai(1).
        gintReadMax = gobjHACY.mintM_Read_Max

        subToMeisaiFromObjHacy(gobjHACY, gintReadMax)

        If fncGetSiireInfo(gobjHACY.mudtKey.intSIIRE) = False Then
            strMsg = "仕入先情報 なし"
        End If

        With Me
            '店舗
            .txtTenpo.Text = gobjHACY.mudtKey.intTENPO.ToString
            ' The store name is looked up from the text box that was just set.
            .lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(Me.txtTenpo.Text))

            'Tantoは、すべてに(保留)記載されている
            .lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, gudtMeisai(1).lngTANTO)
            .txtTanto.Text = gudtMeisai(1).lngTANTO.ToString

            .txtH_Denp.Text = gobjHACY.mudtKey.intDENP.ToString
            .txtSiire.Text = gobjHACY.mudtKey.intSIIRE.ToString

            ' The memo and the consignment flag are taken from order row 1.
            .txtBiko.Text = gobjHACY.mudtM(1).strMEMO1
            .chkItaku.Checked = CBool(gobjHACY.mudtM(1).intITAK)
        End With

        ' The True argument marks the grid and totals as filled from an order slip.
        subDisp_MrsGrid(gintReadMax, True)

        'GridのActive,FocusCellTopLeftはSubRowCount(Me.intCalLen)の後に設定する。
        subTotal_Mrs(True)

        Call sub処理区分Fkey設定(genmMode)

        With Me

            ' The header key fields are locked. The processing date stays editable and receives
            ' focus.
            .cboKUBUN.Enabled = False
            .txtH_Denp.Enabled = False
            .txtTenpo.Enabled = False
            .cboTenpo.Enabled = False
            .txtSiire.Enabled = False
            .cboSiire.Enabled = False

            .chkItaku.Enabled = False

        End With

        Me.txtSDate.Focus()

    End Sub


    ''' <summary>
    ''' Compares the row count already read into objHacyDenp with the count FncHACYU_Check(False)
    ''' returns for that slip's full key, including its date. Equal counts give True. For example, 6
    ''' rows read and 6 counted gives True, while a different count gives False. The count is taken
    ''' before the key is overwritten, which matters when objHacyDenp is gobjHACY itself.
    ''' </summary>
    Private Function fncCheck同一発注日(ByVal objHacyDenp As clsHACY.ClsHACY) As Boolean
        Dim intMRowCount As Integer
        fncCheck同一発注日 = False
        intMRowCount = objHacyDenp.mintM_Read_Max
        gobjHACY.mintKaisya = gintIni会社
        With gobjHACY.mudtKey
            .intKAISYA = gintIni会社
            .intS_DATE = objHacyDenp.mudtKey.intS_DATE
            .intTENPO = objHacyDenp.mudtKey.intTENPO
            .intKUBN = 1
            .intSIIRE = objHacyDenp.mudtKey.intSIIRE
            .intDENP = objHacyDenp.mudtKey.intDENP
        End With
        If intMRowCount = gobjHACY.FncHACYU_Check(False) Then
            fncCheck同一発注日 = True
        Else
            fncCheck同一発注日 = False
        End If
    End Function

#End Region


End Class
