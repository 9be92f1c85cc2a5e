Imports System.Globalization
Imports System.Text

''' <summary>
''' 変換・チェック用の共通関数
''' </summary>
Module modH0322MF_Chk

    ''' <summary>Shift-JIS（全角 = 2バイト、半角 = 1バイト）</summary>
    Private ReadOnly mencSJIS As Encoding = Encoding.GetEncoding(932)

    ''' <summary>
    ''' 入力文字列を数値に変換する。空白・カンマ・日付の "/" は除いて読む（"2024/04/01" → 20240401）。
    ''' 小数部は切り捨て。数値でない・範囲外は 0。
    ''' </summary>
    Private Function fncToDec(ByVal strValue As String) As Decimal
        ' If the input is Nothing it is read as "". Half-width and full-width spaces are removed
        ' along with "," and "/". For example, "1,234.9" becomes 1234.9.
        Dim decWork As Decimal
        Dim strWork As String = If(strValue, "").Replace("/", "").Replace(",", "").Replace(" ", "").Replace("　", "")
        ' The invariant culture makes "." the decimal point. Text that is not a number, or an
        ' empty string, returns 0.
        If Not Decimal.TryParse(strWork, NumberStyles.Number, CultureInfo.InvariantCulture, decWork) Then Return 0
        ' Truncate drops the fraction toward zero, so 12.9 becomes 12 and -12.9 becomes -12.
        Return Decimal.Truncate(decWork)
    End Function

    Public Function fncCheck_CInt(ByVal strValue As String) As Integer
        Dim decWork As Decimal = fncToDec(strValue)
        ' The range is checked on the Decimal before converting. For example, "3000000000" is
        ' above Integer.MaxValue and gives 0, so a result of 0 can mean zero, bad input or
        ' overflow.
        If decWork < Integer.MinValue OrElse Integer.MaxValue < decWork Then Return 0
        Return CInt(decWork)
    End Function

    Public Function fncCheck_CLng(ByVal strValue As String) As Long
        Dim decWork As Decimal = fncToDec(strValue)
        ' Decimal holds values beyond the Long range, so out-of-range text gives 0 here rather
        ' than throwing.
        If decWork < Long.MinValue OrElse Long.MaxValue < decWork Then Return 0
        Return CLng(decWork)
    End Function

    ''' <summary>
    ''' JANコードのチェック（8桁または13桁の数字で、チェックデジットが正しいこと）。
    ''' 正常 0、異常 -1。blnNoMsg = True のときはメッセージを出さない。
    ''' </summary>
    Public Function fncCheckJAN_Tool(ByVal strJAN As String, ByVal blnNoMsg As Boolean) As Integer
        Dim strMsg As String = ""
        ' The input is trimmed first, so surrounding spaces do not count toward the 8 or 13
        ' digits.
        Dim strWork As String = If(strJAN, "").Trim()

        ' Characters are compared with '0' and '9' directly, so full-width digits and signs are
        ' rejected.
        If (strWork.Length <> 8 AndAlso strWork.Length <> 13) OrElse strWork.Any(Function(c) c < "0"c OrElse "9"c < c) Then
            strMsg = "JANコードは8桁または13桁の数字で入力してください。"
        Else
            ' The check digit is computed over every character except the last and compared with
            ' the last digit. For example, "4901234567894" has body sum 126, giving (10 - 6) Mod
            ' 10 = 4, which matches.
            If fncCheckDigit(strWork.Substring(0, strWork.Length - 1)) <> AscW(strWork(strWork.Length - 1)) - AscW("0"c) Then
                strMsg = "JANコードのチェックデジットが正しくありません。"
            End If
        End If

        If strMsg = "" Then Return 0
        ' The message is shown only when blnNoMsg is False, but -1 is returned in both cases.
        If Not blnNoMsg Then MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return -1
    End Function

    ''' <summary>
    ''' EAN のチェックデジット (数字の本体に対する 1 桁。チェックデジットの左隣から 3,1,3,1… の重み)。
    ''' </summary>
    Friend Function fncCheckDigit(ByVal strBody As String) As Integer
        Dim intSum As Integer = 0
        For intI As Integer = 0 To strBody.Length - 1
            ' Weights run from the rightmost body digit: position 0 gets 3, position 1 gets 1, and
            ' so on, which works for both 7-digit and 12-digit bodies. The characters are not
            ' checked, so callers must pass digits only.
            intSum += (AscW(strBody(strBody.Length - 1 - intI)) - AscW("0"c)) * If(intI Mod 2 = 0, 3, 1)
        Next
        ' The outer Mod 10 turns a sum that is already a multiple of 10 into check digit 0 rather
        ' than 10. An empty body gives 0.
        Return (10 - intSum Mod 10) Mod 10
    End Function

    ''' <summary>
    ''' 設定のプリンタがインストールされていればその名前、なければ通常使うプリンタの名前を返す。
    ''' </summary>
    Public Function fncCheckPrinter(ByVal strPrinter As String) As String
        For Each strName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            ' The match is an exact, case-sensitive comparison with an installed printer name.
            If strName = strPrinter Then Return strPrinter
        Next
        ' A new PrinterSettings reports the default printer, so a name that does not match falls
        ' back to it.
        Return New System.Drawing.Printing.PrinterSettings().PrinterName
    End Function

    ''' <summary>
    ''' 端数処理。intDigits = 残す小数桁数、intMode 0:四捨五入 1:切上げ 2:切捨て。
    ''' 負の値は絶対値で処理して符号を戻す（-2.5 → 四捨五入 -3、切上げ -3、切捨て -2）。
    ''' </summary>
    Public Function fncRound(ByVal decValue As Decimal, ByVal intDigits As Integer, ByVal intMode As Integer) As Decimal
        ' 10 ^ intDigits is a Double converted to Decimal: 0 digits gives 1 and 2 digits gives
        ' 100.
        Dim decScale As Decimal = CDec(10 ^ intDigits)
        ' Working on the absolute value makes each mode act the same way on both sides of zero.
        Dim decWork As Decimal = Math.Abs(decValue) * decScale

        Select Case intMode
            Case 1
                decWork = Math.Ceiling(decWork)
            Case 2
                decWork = Math.Floor(decWork)
            Case Else
                ' Adding 0.5 before Floor rounds halves upward: 2.5 becomes 3 and 2.4 becomes 2.
                decWork = Math.Floor(decWork + 0.5D)
        End Select

        ' For example, fncRound(-1.234, 2, 1) gives abs 123.4, ceiling 124, result -1.24.
        ' Math.Sign(0) is 0, so zero stays zero.
        Return Math.Sign(decValue) * decWork / decScale
    End Function

    ''' <summary>
    ''' Shift-JIS で intBytes バイトまでに切り詰める（全角文字の途中では切らない）。
    ''' </summary>
    Public Function fncTrimByteSize(ByVal strValue As String, ByVal intBytes As Integer) As String
        Dim intLen As Integer = 0
        ' Walking by text elements keeps surrogate pairs and combining sequences whole, so a cut
        ' never splits one.
        Dim objEnum As TextElementEnumerator = StringInfo.GetTextElementEnumerator(If(strValue, ""))

        Do While objEnum.MoveNext()
            Dim strElement As String = objEnum.GetTextElement()
            intBytes -= mencSJIS.GetByteCount(strElement)
            ' The element that would go over the limit is excluded. For example, "ab漢字" with 3
            ' bytes keeps "ab", because 漢 would need bytes 3 and 4.
            If intBytes < 0 Then Exit Do
            intLen += strElement.Length
        Loop

        ' intLen counts UTF-16 chars, not bytes, so Substring cuts at the last element that fits.
        ' Nothing gives "".
        Return If(strValue, "").Substring(0, intLen)
    End Function

    ''' <summary>
    ''' 全角文字（Shift-JIS で2バイトの文字）を含むとき True。
    ''' </summary>
    Public Function fncCheck_2ByteStr(ByVal strValue As String) As Boolean
        ' Each char is measured on its own in Shift-JIS, and any char taking two or more bytes
        ' makes the result True.
        Return If(strValue, "").Any(Function(c) mencSJIS.GetByteCount(c.ToString()) >= 2)
    End Function

    ''' <summary>
    ''' テキストボックスの下にカレンダーを表示し、選択した日付を yyyy/MM/dd で書き込む。
    ''' 日付を選んだとき True（テキストボックスが入力できないときは表示せず False）。
    ''' </summary>
    Public Function subShowCalendar(ByVal objText As Object, ByVal frmOwner As Form) As Boolean
        Dim txtDate As TextBoxBase = TryCast(objText, TextBoxBase)
        Dim dtmDate As Date = Today

        ' If the object is not a text box, or the box is disabled or read-only, nothing is shown.
        If txtDate Is Nothing OrElse Not txtDate.Enabled OrElse txtDate.ReadOnly Then Return False
        ' The calendar opens at the date already typed when it parses, and otherwise at today.
        If IsDate(txtDate.Text) Then dtmDate = CDate(txtDate.Text)

        Using frm As New FrmCalendar.frmCalendar(dtmDate)
            ' PointToScreen places the calendar's top-left corner just under the text box in
            ' screen coordinates.
            frm.Location = txtDate.PointToScreen(New Point(0, txtDate.Height))
            If frm.ShowDialog(frmOwner) <> DialogResult.OK Then Return False
            ' The text is changed only after OK, so a cancelled calendar leaves the box as it was.
            txtDate.Text = frm.mdtmDate.ToString("yyyy/MM/dd")
        End Using

        Return True
    End Function

End Module
