''' <summary>
''' マスタ表（列 CD, NM）の読み込みとコンボボックスへの表示、名称の取得。
''' コンボの i 番目の項目 = 表の i 行目（フォームは SelectedIndex で表の行を読む）。
''' </summary>
Module modH0322MF_Get

    ''' <summary>
    ''' 会社 gintIni会社 のマスタを CD 順に読み、cbo が Nothing でなければ "   1 : 本店" の形で並べる。
    ''' 読めないときはログとメッセージを出し、空の表を返す。
    ''' </summary>
    Private Function fncGetMaster(ByVal strTable As String, ByVal intKubun As Integer, ByVal cbo As ComboBox) As DataTable
        Dim dtb As DataTable
        Dim strSQL As String = "SELECT CD, NM FROM " & strTable & " WHERE KAISYA = :KAISYA"

        ' A negative intKubun leaves out the KUBN filter. The SNAME callers pass a kubun of 0 or
        ' more.
        If intKubun >= 0 Then strSQL &= " AND KUBN = :KUBN"
        strSQL &= " ORDER BY CD"

        Try
            ' Parameters are passed as name, value pairs. KUBN is included only when the SQL has
            ' the :KUBN placeholder.
            dtb = New clsSITZ.ClsDBCmd().fncTable(strSQL, If(intKubun >= 0, New Object() {"KAISYA", gintIni会社, "KUBN", intKubun}, New Object() {"KAISYA", gintIni会社}))
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
            MessageBox.Show(strTable & " の読み込みに失敗しました。" & vbNewLine & ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' The fallback table has the same CD and NM columns, so callers and fncGetNM_MyTable
            ' work on it unchanged and simply find nothing.
            dtb = New DataTable
            dtb.Columns.Add("CD", GetType(Integer))
            dtb.Columns.Add("NM", GetType(String))
        End Try

        If cbo IsNot Nothing Then
            ' Clearing first stops repeated loads from adding items twice. Item i matches row i
            ' only because both come from the same table in the same order.
            cbo.Items.Clear()
            For Each dr As DataRow In dtb.Rows
                ' For example, CD 1 with NM "本店  " becomes "   1 : 本店".
                cbo.Items.Add(dr("CD").ToString().PadLeft(4) & " : " & dr("NM").ToString().Trim())
            Next
        End If

        Return dtb
    End Function

    Public Sub subMF_Index_Get_Tenpo(ByVal cbo As ComboBox)
        ' The result also replaces the global table, which fncGetNM_MyTable reads later for name
        ' lookups.
        gdtbTENPO = fncGetMaster("TENPO", -1, cbo)
    End Sub

    Public Sub subMF_Index_Get_Siire(ByVal cbo As ComboBox)
        gdtbSIIRE = fncGetMaster("SIIRE", -1, cbo)
    End Sub

    Public Sub subMF_Index_Get_Tanto(ByVal cbo As ComboBox)
        gdtbTANTO = fncGetMaster("TANTO", -1, cbo)
    End Sub

    Public Sub subMF_Index_Get_Bumon(ByVal cbo As ComboBox)
        gdtbBUMON = fncGetMaster("BUMON", -1, cbo)
    End Sub

    Public Sub subMF_Index_Get_Maker(ByVal cbo As ComboBox)
        gdtbMAKER = fncGetMaster("MAKER", -1, cbo)
    End Sub

    ''' <summary>名称マスタ SNAME の区分 intKubun（3:季節 6:サイズ 8:カラー 98:タグコメント）を dtb に読む。</summary>
    Public Sub subMF_Index_Get_その他名(ByRef dtb As DataTable, ByVal intKubun As Integer, ByVal cbo As ComboBox)
        ' ByRef lets each caller choose which global table, such as gdtbColor or gdtbSIZE,
        ' receives the kubun's rows.
        dtb = fncGetMaster("SNAME", intKubun, cbo)
    End Sub

    ''' <summary>
    ''' dtb から CD がコード（数値として比較、"001" = 1）の行の NM を返す。
    ''' 見つからない・表がない・コードが空か数値でないときは "未登録"。
    ''' </summary>
    Public Function fncGetNM_MyTable(ByVal dtb As DataTable, ByVal objCD As Object) As String
        Dim decCD As Decimal
        Dim decRow As Decimal

        If dtb Is Nothing OrElse objCD Is Nothing OrElse IsDBNull(objCD) Then Return "未登録"
        ' The code is compared as a number. For example, "001" and 1 both give 1, while "" or "A1"
        ' return "未登録" without scanning.
        If Not Decimal.TryParse(objCD.ToString().Trim(), decCD) Then Return "未登録"

        For Each dr As DataRow In dtb.Rows
            ' Rows whose CD does not parse are skipped. The scan is linear and the first numeric
            ' match wins.
            If Decimal.TryParse(dr("CD").ToString(), decRow) AndAlso decRow = decCD Then
                ' Only trailing spaces are removed from the name. Leading spaces are kept.
                Return dr("NM").ToString().TrimEnd()
            End If
        Next

        Return "未登録"
    End Function

End Module
