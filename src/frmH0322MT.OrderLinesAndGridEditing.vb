' Loads purchase order lines from a clsHACY object into the shared gudtMeisai work array, and
' handles key input and colouring for the mrsMeisai MultiRow grid. subToMeisaiFromObjHacy also
' fills gudtIniValue, at the same indexes as gudtMeisai, with each line's received and ordered
' quantities. The editing-control handler attaches KeyDown and DoubleClick handlers to the control
' MultiRow shows for editing. It attaches the KeyPress filter only when the current cell is a
' NumericUpDownCell, which lets that filter cast the current cell to that type. ChangeRowColor and
' SetForeColor restyle every cell of one grid row, chosen by its index.
Imports WK0128MT.clsTANTO
Imports WK0128MT.clsTENPO
Imports WK0128MT.clsSIIRE
Imports WK0128MT.clsBUMON
Imports WK0128MT.clsSETMF
Imports WK0128MT.clsTAXMF
Imports WK0128MT.clsSYSTM
Imports WK0128MT.clsMAKER
Imports WK0128MT.clsSNAME
Imports WK0128MT.clsHINBAN
Imports WK0128MT.clsTAGTR
Imports WK0128MT.clsSYOHN
Imports WK0128MT.clsHACY
Imports WK0128MT.clsSITZ
Imports GrapeCity.ActiveReports
Imports System.Drawing.Printing
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.Win.MultiRow
Imports WK0128MT.cls共通処理

Partial Public Class frmH0322MT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Groups fifteen string settings, such as names, printer, store, supplier, staff, dates and
    ''' slip numbers, under one structure.
    ''' </summary>
    Structure XmlData

        Public Xml名称 As String
        Public XmlTitle As String
        Public XmlMyPrinter As String
        Public Xml区分 As String
        Public Xml委託仕入 As String
        Public Xml伝票印刷 As String
        Public Xml店舗 As String
        Public Xml仕入先 As String
        Public Xml備考 As String
        Public Xml担当者 As String
        Public Xml処理日付 As String
        Public Xml伝票日付 As String
        Public Xml伝票番号 As String
        Public Xml発注伝番 As String
        Public XmlMAKER As String

    End Structure

    Private Sub subToMeisaiFromObjHacy(ByVal objHACY As clsHACY.ClsHACY, ByVal intReadMax As Integer)

        '明細を作業用構造体へ
        '------------------------------------------
        Dim i As Integer = 0

        '***** 行を増やし行数が不足しないように
        ReDim Preserve gudtMeisai(intReadMax + 5)

        ' ''ItemNo 用
        ReDim Preserve gudtIniValue(intReadMax + 5)

        '-------------------------------------------
        For i = 1 To intReadMax
            With gudtMeisai(i)
                ' Row positions are reset to 0 here and are not taken from the source line.
                .intGYO = 0
                .intBGYO = 0
                .lngTANTO = objHACY.mudtM(i).lngTANTO   '担当者
                .intMAKER = objHACY.mudtM(i).intMAKER   'メーカー
                .intBUMON = objHACY.mudtM(i).intBUMON   '部門
                .lngJAN = objHACY.mudtM(i).lngJAN       'JANコード
                .intTOKUBAI = objHACY.mudtM(i).intTOKUBAI   '特売
                .intHAHOU = objHACY.mudtM(i).intHAHOU       '発注方法
                .intITAK = objHACY.mudtM(i).intITAK         '委託区分
                .intTAXKUBN = objHACY.mudtM(i).intTAXKUBN   '課税区分
                ' Remaining quantity is ordered minus received. For example, 10 ordered with 4
                ' received gives 6, while 10 ordered with 12 received gives -2, which the next
                ' step clamps.
                .decKOSU = objHACY.mudtM(i).decKOSU - objHACY.mudtM(i).decSIKOSU       '個数 (仕入数を引く) 
                .intchkDelete = 0
                ' A fully or over-received line gets quantity 0 and the delete flag 1. All of its
                ' totals below then come out as 0.
                If .decKOSU <= 0 Then
                    .decKOSU = 0
                    .intchkDelete = 1
                End If
                .decDKIN = objHACY.mudtM(i).decDKIN         '原単価（税抜）
                .decDKINS = objHACY.mudtM(i).decDKINS       '原単価（税込）
                .decUKIN = objHACY.mudtM(i).decUKIN         '売単価（税抜）
                .decUKINS = objHACY.mudtM(i).decUKINS       '売単価（税込）
                ' The totals use the remaining quantity, not the ordered one. For example, a cost
                ' of 100 with 6 remaining gives 600.
                .decDKEI = .decDKIN * .decKOSU
                .decDKEIS = .decDKINS * .decKOSU
                .decUKEI = .decUKIN * .decKOSU
                .decUKEIS = .decUKINS * .decKOSU

                .intZKOSIN = 0                              '増減フラグ
                .strHINBAN = objHACY.mudtM(i).strHINBAN     '品番
                .intCOLONO = objHACY.mudtM(i).intCOLONO     'カラー
                .intSIZENO = objHACY.mudtM(i).intSIZENO     'サイズ略名
                .intKISETU = objHACY.mudtM(i).intKISETU     '季節略名
                ' The cost total starts equal to the tax-excluded and tax-included line totals
                ' computed just above.
                .decKKEI = .decDKEI                         '原価計（税抜）
                .decKKEIS = .decDKEIS                       '原価計（税込）
                '-----------------------------------------------------------
                If .intTAXKUBN = 1 Then                     '原単価（課抜）
                    .decDKINN = .decDKINS
                    .decUKINN = .decUKINS                   '売単価（課抜）
                    .decKKEIN = .decKKEIS                   '原価計（課抜）
                Else
                    .decDKINN = .decDKIN
                    .decUKINN = .decUKIN                    '売単価（課抜）
                    .decKKEIN = .decKKEI                    '原価計（課抜）
                End If
                '-----------------------------------------------------------
                .decDKEIN = .decDKINN * .decKOSU            '原価計（金額）
                .decUKEIN = .decUKINN * .decKOSU            '売上計（金額）
                .decPKEIN = 0                               '粗利益額
                '-----------------------------------------------------------
                .intNDATE = objHACY.mudtM(i).intNDATE       ' 入荷予定日
                ' Order date, slip number, store and supplier come from the order header key, so
                ' every line copied in one call carries the same values.
                .intHSDate = objHACY.mudtKey.intS_DATE      '更新時移行にて必要(キー情報設定)
                .intHDenp = objHACY.mudtKey.intDENP         '      "
                .intHGyo = objHACY.mudtM(i).intGYO         '      "
                .intMGyo = objHACY.mudtM(i).intMGYO
                .strCOLONAME = objHACY.mudtM(i).strCOLONAME
                .strSIZENAME = objHACY.mudtM(i).strSIZENAME 'サイズ名略称

                .intSIZEPAT = objHACY.mudtM(i).intSIZEPAT   'サイズパターン
                '更新時移行にて必要
                .intHTenpo = objHACY.mudtKey.intTENPO       '        "
                .intHSiire = objHACY.mudtKey.intSIIRE       '        "
                .intHSIDate = objHACY.mudtM(i).intSIDATE    '        "
                ' CInt rounds the decimal received quantity to the nearest integer.
                .intHSIKosu = CInt(objHACY.mudtM(i).decSIKOSU) '        "
                .intHSIDenp = objHACY.mudtM(i).intSIDENP    '        "
                .intHSIENDDate = objHACY.mudtM(i).intSIENDDATE '        "
                .intSIENDDATE = objHACY.mudtM(i).intSIENDDATE '停止日 

                .intNDATE1 = objHACY.mudtM(i).intNDATE1
                .intGENKA = objHACY.mudtM(i).intGENKA
                .intPRES = objHACY.mudtM(i).intPRES
                .intLABELNO = objHACY.mudtM(i).intLABELNO

                ' Concatenating with an empty string turns a Nothing memo into an empty string.
                .strMEMO1_TAG = "" & objHACY.mudtM(i).strMEMO1
                .strMEMO2_TAG = "" & objHACY.mudtM(i).strMEMO2

                '２重税率対応
                .intTAXNO = gobjHACY.mudtM(i).intTAXNO
                .decTAXRATE = gobjHACY.mudtM(i).decTAXRATE

                .intTAXNO_D = gobjHACY.mudtM(i).intTAXNO_D
                .decTAXRATE_D = gobjHACY.mudtM(i).decTAXRATE_D

                '発注済数量を保持する
                '------------------------------------------------
                gudtIniValue(i).decNowSIIRE = objHACY.mudtM(i).decSIKOSU
                gudtIniValue(i).decH_KOSU = objHACY.mudtM(i).decKOSU

            End With

        Next

    End Sub

    '****************************************************
    '***** 明細イベント *********************************
    '****************************************************
    '**
    '**   1.コントロール取得
    '**
    '    Name:       mrsMeisai_EditingControlShowing
    '    Contents:   コントロール取得
    '    Argument:
    '               (I)sender As Object
    '               (I)e As GrapeCity.Win.MultiRow.EditingControlShowingEventArgs
    '    Return:     
    '****************************************************
    Private Sub mrsMeisai_EditingControlShowing(sender As Object, e As GrapeCity.Win.MultiRow.EditingControlShowingEventArgs) Handles mrsMeisai.EditingControlShowing

        ' e.Control is the editing control that MultiRow shows for the cell being edited.
        Dim ctl As Control = e.Control

        If ctl Is Nothing Then
            Exit Sub
        End If

        '-------------------------------------------------
        'イベントプロシージャの多重登録をさける 
        RemoveHandler ctl.KeyDown, AddressOf EditingControl_KeyDown
        '再登録
        AddHandler ctl.KeyDown, AddressOf EditingControl_KeyDown
        RemoveHandler ctl.DoubleClick, AddressOf EditingControl_DoubleClick
        '再登録
        AddHandler ctl.DoubleClick, AddressOf EditingControl_DoubleClick
        '-------------------------------------------------
        '-------------------------------------------------
        If TypeOf mrsMeisai.CurrentCell Is NumericUpDownCell Then
            '<<<<<<< 2011.09.15 追加
            RemoveHandler ctl.KeyPress, AddressOf EditingControl_KeyPress
            '<<<<<<< 2011.09.15 追加
            AddHandler ctl.KeyPress, AddressOf EditingControl_KeyPress
        End If
        '-------------------------------------------------
    End Sub

    '****************************************************
    '***** 明細イベント *********************************
    '****************************************************
    '**
    '**   3.キー制御　サブルーチン 
    '    新機能　数値入力　最大桁数超過
    '    Name:       EditingControl_KeyPress
    '    Contents:   1.キーの制御
    '    Argument:  (I)sender As Object
    '               (I)e As System.Windows.Forms.KeyPressEventArgs
    '    Return:     なし
    '****************************************************
    Private Sub EditingControl_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        'カレントセルの設定取得
        Dim cell As NumericUpDownCell = CType(mrsMeisai.CurrentCell, NumericUpDownCell)

        ' Setting e.Handled to True discards the typed character. Keys that fall through with no
        ' action are accepted.
        Select Case e.KeyChar

            ' Enter and Backspace are always accepted, so the user can still finish an edit or
            ' delete digits even when the other checks would refuse input.
            Case ChrW(Keys.Enter)
            Case ChrW(Keys.Back)     ' Backspace
            Case "-"
                'マイナスを許容しない場合
                If cell.Minimum >= 0 Then
                    e.Handled = True
                End If

            Case "."
                '小数点以下の桁数が条件より、多い場合
                If cell.DecimalPlaces = 0 Then
                    e.Handled = True
                End If

            Case Else
                Dim ctl As System.Windows.Forms.Control = CType(sender, System.Windows.Forms.Control)
                Dim strText As String

                ' Every other character is checked against the integer part of the current text,
                ' before the key is applied.
                If Not ctl.Text Is Nothing Then

                    strText = ctl.Text
                    Dim iSeiN As Integer = strText.IndexOf("."c)

                    ' Only the part before the decimal point is measured, and thousands commas are
                    ' removed before counting.
                    If iSeiN >= 0 Then
                        strText = strText.Substring(0, iSeiN)
                    End If

                    strText = strText.Replace(",", "")

                    Dim iLen As Integer = Len(strText)

                    ' The limit is the digit count of the cell's Maximum. For example, with a
                    ' Maximum of 9999 the limit is 4, and text of "12,345" strips to "12345",
                    ' which is 5 characters, so the key is refused.
                    If iLen > cell.Maximum.ToString.Length Then
                        e.Handled = True
                    End If
                End If

        End Select

    End Sub

    '******************************************************
    '   Name:       ChangeRowColor
    '   Contents:   行の色を設定
    '   Argument:   
    '              (I)intMRow As Integer      '処理対象行
    '   Return:     なし
    '******************************************************
    Private Sub ChangeRowColor(ByVal intMRow As Integer,
                              ByVal color As System.Drawing.Color)

        '行の色を変える
        '---------------------------------
        For Each cel As Cell In mrsMeisai.Rows(intMRow).Cells
            ' Removing the gradient lets the flat BackColor show.
            cel.Style.GradientStyle = GrapeCity.Win.MultiRow.GradientStyle.None
            cel.Style.BackColor = color
            ' The disabled colour is set too, so read-only or disabled cells in the row show the
            ' same colour.
            cel.Style.DisabledBackColor = color
        Next

    End Sub

    '******************************************************
    '   Name:       SetForeColor
    '   Contents:   数値入力セルの文字色を設定
    '              (マイナスは赤文字)
    '   Argument:   
    '              (I)intMRow As Integer      '処理対象行
    '   Return:     なし
    '******************************************************
    Private Sub SetForeColor(ByVal intMRow As Integer)

        '数値入力セルの文字色を設定
        '-----------------------------
        For Each cel As Cell In mrsMeisai.Rows(intMRow).Cells

            '数値入力セルの場合
            If TypeOf cel Is NumericUpDownCell Then

                ' CDec turns an empty Value into 0, so empty numeric cells are shown in black.
                ' Only cells holding a negative value turn red.
                If CDec(cel.Value) < 0 Then
                    cel.Style.ForeColor = Color.Red
                Else
                    cel.Style.ForeColor = Color.Black
                End If

            End If

        Next

    End Sub

End Class
