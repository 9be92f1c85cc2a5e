Namespace cntFkeyPanel

    ''' <summary>
    ''' 画面下部のファンクションキーパネル（メッセージバー・プログレスバー・Ｆキー１２個）。
    ''' キー番号 1～12 は通常、13～24 は Shift/Alt 併用（cntsubFP_Disp(2) で表示切替）。
    ''' </summary>
    Public Class cntFkeyPanel
        Inherits UserControl

        Public Event cntFkey_Down(ByVal intFkey As Integer)
        Public Event cntFkey_Mouse(ByVal blnEnter As Boolean, ByVal intFkey As Integer)

        ''' <summary>
        ''' Arrays of 25 elements are indexed directly by key number 1 to 24, and index 0 is unused.
        ''' </summary>
        Public mcntFPstrL_NAME(24) As String        'キー名称（"F1" 等）
        Public mcntFPstrB_NAME(24) As String        'キー表題
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPintF_FUNC(24) As Boolean       'True = 使用可
        ''' <summary>
        ''' This is a one-element array. Only index 0 is read, by cntsubFP_Disp(6).
        ''' </summary>
        Public mcntFPintPbar(0) As Integer          'プログレスバー値（0～100、0 で非表示）
        Public mcntFPstrMsg As String = ""

        Private mlblMsg As New Label
        Private mpbrBar As New ProgressBar
        Private mbtnKey(11) As Button
        Private mintKeySet As Integer = 0           '0 = キー 1～12 表示中、12 = キー 13～24 表示中

        Public Sub New()
            Me.Size = New Size(1012, 100)
            Me.Font = New Font("ＭＳ ゴシック", 9.75!, FontStyle.Bold, GraphicsUnit.Point, 128)
            With mlblMsg
                .SetBounds(4, 3, 800, 24)
                .BorderStyle = BorderStyle.Fixed3D
                .BackColor = Color.White
                .TextAlign = ContentAlignment.MiddleLeft
                .Font = New Font("ＭＳ ゴシック", 11.25!, FontStyle.Regular, GraphicsUnit.Point, 128)
            End With
            mpbrBar.SetBounds(808, 5, 200, 20)
            mpbrBar.Visible = False
            Me.Controls.Add(mlblMsg)
            Me.Controls.Add(mpbrBar)
            For intI As Integer = 0 To 11
                mbtnKey(intI) = New Button
                With mbtnKey(intI)
                    ' X = 4 + i*80 + (i\4)*20, which groups the buttons in threes of four with a
                    ' 20-pixel gap between groups. For example, i = 4 gives 4 + 320 + 20 = 344.
                    .SetBounds(4 + intI * 80 + (intI \ 4) * 20, 31, 78, 64)
                    .TabStop = False
                    ' Tag holds 1 to 12, and fncKeyNo adds mintKeySet to turn it into the logical
                    ' key number.
                    .Tag = intI + 1
                    ' The buttons stay disabled until cntsubFP_Disp(1) or (2) applies
                    ' mcntFPintF_FUNC.
                    .Enabled = False
                End With
                AddHandler mbtnKey(intI).Click, AddressOf subKey_Click
                AddHandler mbtnKey(intI).MouseEnter, AddressOf subKey_MouseEnter
                AddHandler mbtnKey(intI).MouseLeave, AddressOf subKey_MouseLeave
                Me.Controls.Add(mbtnKey(intI))
            Next
            mcntFP_Init()
        End Sub

        ''' <summary>キー情報・メッセージ・プログレスバー値をクリアする</summary>
        Public Sub mcntFP_Init()
            ' This only resets the arrays. The buttons, label and bar keep showing their current
            ' state until cntsubFP_Disp is called.
            For intI As Integer = 0 To 24
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = SystemColors.Control
                mcntFPcolFColor(intI) = SystemColors.ControlText
                mcntFPintF_FUNC(intI) = False
            Next
            mcntFPintPbar(0) = 0
            mcntFPstrMsg = ""
        End Sub

        ''' <summary>1:キー1～12表示 2:キー13～24表示 5:メッセージ表示 6:プログレスバー表示</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1, 2
                    ' Mode 2 sets the offset to 12, so button 0 shows key 13 and button 11 shows
                    ' key 24.
                    mintKeySet = If(intMode = 2, 12, 0)
                    For intI As Integer = 0 To 11
                        Dim intNo As Integer = intI + 1 + mintKeySet
                        With mbtnKey(intI)
                            .Text = mcntFPstrL_NAME(intNo) & vbCrLf & mcntFPstrB_NAME(intNo)
                            .BackColor = mcntFPcolBColor(intNo)
                            .ForeColor = mcntFPcolFColor(intNo)
                            .Enabled = mcntFPintF_FUNC(intNo)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    ' The value is clamped to the bar's range, so with the default maximum of 100,
                    ' a value of 150 shows as 100 instead of throwing.
                    mpbrBar.Value = Math.Max(mpbrBar.Minimum, Math.Min(mpbrBar.Maximum, mcntFPintPbar(0)))
                    ' Visibility is based on the unclamped value, so zero or a negative value
                    ' hides the bar.
                    mpbrBar.Visible = (mcntFPintPbar(0) > 0)
                    ' Refresh repaints the bar at once, which shows progress during a long loop on
                    ' the UI thread.
                    mpbrBar.Refresh()
            End Select
        End Sub

        ''' <summary>押されたＦキー（1～24）を処理。Shift/Alt 押下中または 13～24 表示中は +12。</summary>
        Public Sub cntFkey_Down_Chk(ByVal intFkey As Integer)
            ' F1 to F12 move up by 12 when Shift or Alt is held or the upper set is shown, so F3
            ' becomes 15. Numbers already in 13 to 24 pass through unchanged.
            If intFkey >= 1 AndAlso intFkey <= 12 AndAlso _
               ((Control.ModifierKeys And (Keys.Shift Or Keys.Alt)) <> Keys.None OrElse mintKeySet = 12) Then
                intFkey += 12
            End If
            If intFkey < 1 OrElse intFkey > 24 Then Exit Sub
            ' A key whose flag is False raises nothing, whether or not its button looks enabled.
            If mcntFPintF_FUNC(intFkey) Then RaiseEvent cntFkey_Down(intFkey)
        End Sub

        ''' <summary>Ｆキー（1～24）にフォーカスを移す</summary>
        Public Sub cntsubFP_Focus(ByVal intFkey As Integer)
            If intFkey < 1 OrElse intFkey > 24 Then Exit Sub
            ' (n - 1) Mod 12 maps 13 to 24 onto the same twelve buttons, so 15 focuses button 2.
            ' The displayed key set is not switched.
            mbtnKey((intFkey - 1) Mod 12).Focus()
        End Sub

        Private Function fncKeyNo(ByVal sender As Object) As Integer
            ' The result depends on mintKeySet at the time of the event, so the same button gives
            ' 3 or 15.
            Return CInt(CType(sender, Button).Tag) + mintKeySet
        End Function

        Private Sub subKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim intNo As Integer = fncKeyNo(sender)
            ' The flag is checked again here because mcntFPintF_FUNC can change after the last
            ' cntsubFP_Disp without the button's Enabled state being updated.
            If mcntFPintF_FUNC(intNo) Then RaiseEvent cntFkey_Down(intNo)
        End Sub

        Private Sub subKey_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Mouse(True, fncKeyNo(sender))
        End Sub

        Private Sub subKey_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Mouse(False, fncKeyNo(sender))
        End Sub

    End Class

End Namespace
