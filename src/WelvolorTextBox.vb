Imports System.ComponentModel
Imports System.Globalization

Namespace WelvolorTextBox

    ''' <summary>
    ''' 入力制限・書式・離脱時チェック付きテキストボックス。
    ''' NumOnly: 数字（Nnsﾏｲﾅｽ で負号、WelvolorDecimal 桁の小数）、範囲 WelvolorMinValue～WelvolorMaxValue、
    '''          離脱時 WelvolorFormat で書式化（例 "###,###,##0"）。
    ''' DateTime: yyyyMMdd / yyyy/MM/dd を受付、離脱時 WelvolorFormat（"0000/00/00"）で表示。
    ''' WelvolorExitCheck と共有スイッチ WelvolorExitCheckSh が True のとき、不正値は WelvolorMsg を表示し
    ''' フォーカスを留める（WelvolorErrValue = True）。
    ''' </summary>
    Public Class WelvolorTextBox
        Inherits TextBox

        Public Enum CHAR_MODE
            All
        End Enum

        ''' <summary>
        ''' With All, key presses are not filtered by mode. fncCheckValue has no case for All, so
        ''' any text passes the exit check.
        ''' </summary>
        Public Enum USE_MODE
            All
            NumOnly
            DateTime
        End Enum

        ''' <summary>全ボックス共通の離脱時チェック可否（Ｆキー上にポインタがある間 False）</summary>
        Public Shared Property WelvolorExitCheckSh As Boolean = True

        Public Property WelvolorCharMode As CHAR_MODE = CHAR_MODE.All
        Public Property WelvolorMode As USE_MODE = USE_MODE.All
        ''' <summary>
        ''' "." can be typed only when this is above 0, and fncCheckValue rejects values with more
        ''' decimals. For example, with 1, "1.25" is refused because Math.Round gives 1.2.
        ''' </summary>
        Public Property WelvolorDecimal As Integer = 0
        Public Property WelvolorDefault As String = ""
        ''' <summary>
        ''' This is set on every exit check, even when the check is switched off and the focus is
        ''' allowed to leave.
        ''' </summary>
        Public Property WelvolorErrValue As Boolean = False
        Public Property WelvolorExitCheck As Boolean = True
        Public Property WelvolorFormat As String = ""
        ''' <summary>
        ''' Compared with fncByteLen of the text as it would be after the key press.
        ''' </summary>
        Public Property WelvolorMaxByte As Integer = 32767
        ''' <summary>
        ''' In DateTime mode the bounds are compared with the date as an eight-digit yyyyMMdd
        ''' integer, so the defaults 0 to 99999999 accept any date.
        ''' </summary>
        Public Property WelvolorMaxValue As Decimal = 99999999D
        Public Property WelvolorMinValue As Decimal = 0D
        Public Property WelvolorMsg As String = ""
        Public Property WelvolorNextFocus As Boolean = True
        ''' <summary>
        ''' When this is not empty, a typed character must also appear in it, on top of the mode's
        ''' own filter.
        ''' </summary>
        Public Property WelvolorOnlyChar As String = ""
        Public Property WelvolorSelAll As Boolean = True
        Public Property Nnsﾏｲﾅｽ As Boolean = False

        ''' <summary>
        ''' BeginInvoke queues SelectAll to run after the current focus handling completes.
        ''' IsHandleCreated is checked because BeginInvoke needs the window handle.
        ''' </summary>
        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            MyBase.OnEnter(e)
            If WelvolorSelAll AndAlso IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf SelectAll))
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' Control characters such as backspace skip every filter, and so does any key in a
            ' read-only box.
            If Not Char.IsControl(e.KeyChar) AndAlso Not Me.ReadOnly Then
                ' strRest is the text with the current selection removed, that is, what remains
                ' when the key replaces the selection. The filters below judge against it.
                Dim strRest As String = Text.Remove(SelectionStart, SelectionLength)
                Dim blnOK As Boolean = True
                Select Case WelvolorMode
                    Case USE_MODE.NumOnly
                        ' "-" is accepted only at position 0 and only once, and "." only once and
                        ' only when decimals are allowed. Because strRest omits the selection,
                        ' typing over a selected "-" or "." is still accepted.
                        blnOK = (e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c) _
                            OrElse (e.KeyChar = "-"c AndAlso Nnsﾏｲﾅｽ AndAlso SelectionStart = 0 AndAlso Not strRest.Contains("-")) _
                            OrElse (e.KeyChar = "."c AndAlso WelvolorDecimal > 0 AndAlso Not strRest.Contains("."))
                    Case USE_MODE.DateTime
                        ' Digits and "/" pass in any order; the actual date is checked only on
                        ' exit.
                        blnOK = (e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c) OrElse e.KeyChar = "/"c
                End Select
                If WelvolorOnlyChar <> "" AndAlso Not WelvolorOnlyChar.Contains(e.KeyChar) Then blnOK = False
                ' Example: with WelvolorMaxByte = 4 and text "ab", typing a full-width character
                ' gives 1+1+2 = 4 bytes and is accepted. A second one would give 6 and is refused.
                If fncByteLen(strRest.Insert(SelectionStart, e.KeyChar)) > WelvolorMaxByte Then blnOK = False
                ' Handled = True drops the character, and returning before MyBase.OnKeyPress also
                ' keeps KeyPress handlers from being raised.
                If Not blnOK Then e.Handled = True : Exit Sub
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Dim blnEnter As Boolean = (e.KeyCode = Keys.Enter AndAlso e.Modifiers = Keys.None)
            '不正値は Enter を通さない（フォームの KeyDown も呼ばない）
            If blnEnter AndAlso Not fncExitCheck() Then e.SuppressKeyPress = True : Exit Sub
            ' KeyDown event handlers run here; one that sets e.Handled stops the focus move below.
            MyBase.OnKeyDown(e)
            If Not blnEnter Then Exit Sub
            ' SelectNextControl moves forward among tab stops, wrapping at the end. Leaving the
            ' box raises Validating, which runs fncExitCheck again on the text just formatted.
            If Not e.Handled AndAlso WelvolorNextFocus AndAlso Me.Focused AndAlso FindForm() IsNot Nothing Then
                FindForm().SelectNextControl(Me, True, True, True, True)
            End If
            ' Every plain Enter is suppressed, so no KeyPress follows for it.
            e.SuppressKeyPress = True
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
            ' Cancel keeps the focus in the box. Validating handlers are raised only for accepted
            ' values.
            If Not fncExitCheck() Then e.Cancel = True : Exit Sub
            MyBase.OnValidating(e)
        End Sub

        ''' <summary>
        ''' 空なら WelvolorDefault をセットし、値を検査・書式化する。チェック有効時に不正なら
        ''' WelvolorMsg を表示して False を返す（呼出側でフォーカスを留める）。
        ''' </summary>
        Private Function fncExitCheck() As Boolean
            ' Read-only or disabled boxes are never checked or reformatted.
            If Me.ReadOnly OrElse Not Me.Enabled Then Return True
            ' Text made only of spaces is replaced by the default before checking, so the default
            ' itself is checked and formatted.
            If Text.Trim = "" AndAlso WelvolorDefault <> "" Then Text = WelvolorDefault
            Dim blnOK As Boolean = fncCheckValue()
            WelvolorErrValue = Not blnOK
            ' With either switch off, an invalid value lets the focus go without a message, though
            ' WelvolorErrValue stays True.
            If blnOK OrElse Not WelvolorExitCheck OrElse Not WelvolorExitCheckSh Then Return True
            If WelvolorMsg <> "" Then MessageBox.Show(WelvolorMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Selecting everything lets the user retype the rejected value at once.
            SelectAll()
            Return False
        End Function

        ''' <summary>モード別の値チェック。正しければ書式化した値を Text に戻す。</summary>
        Private Function fncCheckValue() As Boolean
            Dim strValue As String = Text.Trim
            ' Empty text passes in every mode.
            If strValue = "" Then Return True
            Select Case WelvolorMode
                Case USE_MODE.NumOnly
                    Dim decValue As Decimal
                    ' Commas are dropped first, so text formatted like "1,234,567" on an earlier
                    ' exit parses again.
                    strValue = strValue.Replace(",", "")
                    ' Parsing uses the invariant culture and allows only a leading sign and a
                    ' decimal point. "-12.5" parses, while "1 000" or a lone "-" fails.
                    If Not Decimal.TryParse(strValue, NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, _
                                            CultureInfo.InvariantCulture, decValue) Then Return False
                    ' A negative value needs Nnsﾏｲﾅｽ even when WelvolorMinValue is below 0.
                    If decValue < 0 AndAlso Not Nnsﾏｲﾅｽ Then Return False
                    If decValue <> Math.Round(decValue, Math.Max(0, WelvolorDecimal)) Then Return False
                    ' Both bounds are inclusive.
                    If decValue < WelvolorMinValue OrElse decValue > WelvolorMaxValue Then Return False
                    If WelvolorFormat <> "" Then
                        ' Example: 1234567 with format "###,###,##0" becomes "1,234,567". The
                        ' format is applied with the current culture.
                        Text = decValue.ToString(WelvolorFormat)
                    Else
                        Text = decValue.ToString(CultureInfo.InvariantCulture)
                    End If
                Case USE_MODE.DateTime
                    Dim dtmValue As Date
                    ' Eight digits or slash forms, with or without leading zeros, are accepted.
                    ' Anything else returns False.
                    If Not Date.TryParseExact(strValue, New String() {"yyyyMMdd", "yyyy/MM/dd", "yyyy/M/d"}, _
                                              CultureInfo.InvariantCulture, DateTimeStyles.None, dtmValue) Then Return False
                    ' The date becomes the integer with the same eight yyyyMMdd digits, which both
                    ' the range check and the display format use.
                    Dim intValue As Integer = CInt(dtmValue.ToString("yyyyMMdd"))
                    If intValue < WelvolorMinValue OrElse intValue > WelvolorMaxValue Then Return False
                    ' "0000/00/00" is a numeric custom format, so the eight digits come out as
                    ' four, two and two separated by "/". That is the form "yyyy/MM/dd" reads back
                    ' on the next check.
                    Text = intValue.ToString(If(WelvolorFormat <> "", WelvolorFormat, "0000/00/00"))
            End Select
            Return True
        End Function

        ''' <summary>Shift-JIS でのバイト数（ASCII・半角カナ 1、その他 2）</summary>
        Private Shared Function fncByteLen(ByVal strValue As String) As Integer
            ' Widths are counted per UTF-16 unit: below U+0080 and U+FF61–U+FF9F count 1, anything
            ' else 2. So "ｱA漢" counts 4, and a surrogate pair also counts 4.
            Dim intLen As Integer = 0
            For Each chr As Char In strValue
                intLen += If(AscW(chr) < &H80 OrElse (AscW(chr) >= &HFF61 AndAlso AscW(chr) <= &HFF9F), 1, 2)
            Next
            Return intLen
        End Function

    End Class

End Namespace
