Namespace cntHaedPanel

    ''' <summary>
    ''' 画面上部のヘッドパネル。mcntHP_NAME(0～9) = タイトル, プログラムID, バージョン, "店舗番号:", 店舗,
    ''' "端末番号:", 端末, "担当者:", 担当者コード, 担当者名。mcntHP_Disp で表示する。
    ''' </summary>
    Public Class cntHeadPanel
        Inherits UserControl

        ''' <summary>
        ''' Callers fill these ten texts and then call mcntHP_Disp. Assigning an element alone does
        ''' not change what is on screen, because the labels are only copied from this array in
        ''' mcntHP_Disp.
        ''' </summary>
        Public mcntHP_NAME(9) As String

        Private mlblName(9) As Label

        Public Sub New()
            '                              タイトル  PGMID  Ver   店舗:  店舗   端末:  端末   担当:  担当CD 担当名
            Dim intX() As Integer = {8, 770, 860, 290, 372, 448, 530, 590, 660, 730}
            ' Indexes 0 to 2 (title, program ID, version) sit on the top line at Y 10, and indexes
            ' 3 to 9 share the lower line at Y 68.
            Dim intY() As Integer = {10, 10, 10, 68, 68, 68, 68, 68, 68, 68}
            Dim intW() As Integer = {600, 88, 148, 82, 60, 82, 44, 70, 64, 276}
            Me.Size = New Size(1012, 96)
            For intI As Integer = 0 To 9
                mcntHP_NAME(intI) = ""
                mlblName(intI) = New Label
                With mlblName(intI)
                    ' The title label is 36 high for its larger font; every other label is 22
                    ' high.
                    .SetBounds(intX(intI), intY(intI), intW(intI), If(intI = 0, 36, 22))
                    .TextAlign = If(intI = 0, ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter)
                    .Font = New Font("ＭＳ ゴシック", If(intI = 0, 18.0!, 11.25!), _
                                     If(intI = 0, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Point, 128)
                    ' The value fields (store, terminal, staff code, staff name) get a white boxed
                    ' look, while the caption labels stay plain.
                    If intI = 4 OrElse intI = 6 OrElse intI = 8 OrElse intI = 9 Then
                        .BorderStyle = BorderStyle.FixedSingle
                        .BackColor = Color.White
                    End If
                    ' The staff name overrides the centring set above, so a long name starts at
                    ' the left edge.
                    If intI = 9 Then .TextAlign = ContentAlignment.MiddleLeft
                End With
                Me.Controls.Add(mlblName(intI))
            Next
        End Sub

        ''' <summary>表示項目をクリアする</summary>
        Public Sub mcntHP_Init()
            ' Only the array is cleared; the labels keep their old text until mcntHP_Disp runs.
            For intI As Integer = 0 To 9
                mcntHP_NAME(intI) = ""
            Next
        End Sub

        ''' <summary>mcntHP_NAME の内容を表示する</summary>
        Public Sub mcntHP_Disp()
            For intI As Integer = 0 To 9
                mlblName(intI).Text = mcntHP_NAME(intI)
            Next
            ' Refresh repaints at once, so the new texts show even during a long operation.
            Me.Refresh()
        End Sub

    End Class

End Namespace
