' 代用品: GrapeCity MultiRow (GrapeCity.Win.MultiRow.dll) のグリッド GcMultiRow
' 製品のコードではない。frmH0322MT が使う範囲だけを自作した WinForms コントロール:
' テンプレート (Template) の名前付きセルで行を作り、見出しと行を自分で描画し、編集中だけセルの上に
' TextBox / NumericUpDownEditingControl を重ねる。
'   キー: ショートカット (既定 + Register) は ProcessCmdKey で受ける。編集中はその前に編集コントロールの
'         KeyDown ハンドラへ渡し、Handled ならグリッドは何もしない。ほかのキー (Home、F キー) は普通に
'         フォームの KeyPreview → 編集コントロールの KeyDown へ届く。
'   セルを離れるとき (Enter / Tab / 矢印 / クリック / CurrentCellPosition / フォーカスが外へ) は CellValidating、
'         Cancel なら留まって編集を続け、そうでなければ編集を確定してから移り、CellEnter。
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace GrapeCity.Win.MultiRow

    Public Class GcMultiRow
        Inherits Control
        Implements ISupportInitialize

        Public Event CellContentClick As EventHandler(Of CellEventArgs)
        Public Event CellEnter As EventHandler(Of CellEventArgs)
        Public Event CellMouseEnter As EventHandler(Of CellEventArgs)
        Public Event CellValidating As EventHandler(Of CellValidatingEventArgs)
        Public Event EditingControlShowing As EventHandler(Of EditingControlShowingEventArgs)

        Private mobjTemplate As Template
        Private ReadOnly mobjRows As New RowCollection
        Private ReadOnly mobjHeaders As New ColumnHeaderSectionCollection
        Private mintCurRow As Integer = -1                 ' 現在セル (-1 = なし)
        Private mstrCurName As String = ""
        Private mobjEditCell As Cell                        ' 編集中のセル (Nothing = 編集していない)
        Private mobjEditor As Control                       ' その編集コントロール
        Private ReadOnly mobjNumEditor As New NumericUpDownEditingControl
        Private ReadOnly mobjTxtEditor As New TextBoxEditingControl
        Private ReadOnly mobjVScroll As New VScrollBar
        Private ReadOnly mobjToolTip As New ToolTip
        Private mintTopRow As Integer                       ' 一番上に見えている行
        Private mobjHoverCell As Cell
        Private mobjPressCell As Cell
        Private mintValidating As Integer                   ' CellValidating の最中 (入れ子の検証をしない)
        Private mblnLeaving As Boolean                      ' フォーカスがグリッドの外へ出る途中
        Private mstrRejected As String                      ' 外へ出るときの検証で通らなかった編集中の文字
        Private mblnMouseFocus As Boolean
        Private mblnReadOnly As Boolean
        Private menmScrollBars As ScrollBars = ScrollBars.Vertical
        Private msngScaleX As Single = 1.0F                 ' フォームの自動拡大率 (テンプレートの座標に掛ける)
        Private msngScaleY As Single = 1.0F

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            MyBase.BackColor = SystemColors.AppWorkspace
            AlternatingRowsDefaultCellStyle = New CellStyle With {.mobjOwner = Me}
            ShortcutKeyManager = New ShortcutKeyManager()
            mobjNumEditor.Visible = False
            mobjTxtEditor.Visible = False
            Controls.Add(mobjNumEditor)
            Controls.Add(mobjTxtEditor)
            AddHandler mobjVScroll.Scroll, Sub(s, e) subScrollTo(e.NewValue)
            Controls.Add(mobjVScroll)
            subUpdateScroll()
        End Sub

#Region "プロパティ"
        ''' <summary>
        ''' These four are stored but never read in this class, so their values change nothing here;
        ''' MultiRow acts on them, for example by adding a blank input row at the end when
        ''' AllowUserToAddRows is True.
        ''' </summary>
        Public Property AllowUserToAddRows As Boolean
        Public Property AllowUserToDeleteRows As Boolean
        Public Property AllowUserToResize As Boolean
        Public Property AllowUserToZoom As Boolean
        ''' <summary>
        ''' Never read in this class, so editing starts the same way whatever this is set to;
        ''' MultiRow uses EditMode to decide when editing begins.
        ''' </summary>
        Public Property EditMode As EditMode = EditMode.EditOnKeystrokeOrShortcutKey
        Public ReadOnly Property ShortcutKeyManager As ShortcutKeyManager
        ''' <summary>奇数行 (1, 3, …) の既定スタイル</summary>
        Public ReadOnly Property AlternatingRowsDefaultCellStyle As CellStyle

        Public Property [ReadOnly] As Boolean
            Get
                Return mblnReadOnly
            End Get
            Set(value As Boolean)
                mblnReadOnly = value
                If value Then subCancelEdit()
            End Set
        End Property

        ''' <summary>
        ''' Only a vertical bar exists here, so Horizontal or Both never show a horizontal bar, and
        ''' Horizontal or None hide the vertical one (see subUpdateScroll); MultiRow scrolls
        ''' sideways when the template is wider than the grid.
        ''' </summary>
        Public Property ScrollBars As ScrollBars
            Get
                Return menmScrollBars
            End Get
            Set(value As ScrollBars)
                menmScrollBars = value
                subUpdateScroll()
            End Set
        End Property

        ''' <summary>定義体。設定すると行を消し、見出しを複製し直す</summary>
        Public Property Template As Template
            Get
                Return mobjTemplate
            End Get
            Set(value As Template)
                RowCount = 0
                mobjTemplate = value
                mobjHeaders.mlstSections.Clear()
                If value IsNot Nothing Then
                    For Each sec As ColumnHeaderSection In value.ColumnHeaders.mlstSections
                        mobjHeaders.mlstSections.Add(CType(sec.fncClone(Me, mobjHeaders.mlstSections.Count), ColumnHeaderSection))
                    Next
                End If
                subUpdateScroll()
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property ColumnHeaders As ColumnHeaderSectionCollection
            Get
                Return mobjHeaders
            End Get
        End Property

        Public ReadOnly Property Rows As RowCollection
            Get
                Return mobjRows
            End Get
        End Property

        ''' <summary>行数。増やすとテンプレートのセルで行を作り、減らすと末尾の行を捨てる</summary>
        Public Property RowCount As Integer
            Get
                Return mobjRows.mlstRows.Count
            End Get
            Set(value As Integer)
                Dim lst As List(Of Row) = mobjRows.mlstRows
                value = Math.Max(0, value)
                If value < lst.Count Then
                    If mintCurRow >= value Then
                        subCancelEdit()
                        mintCurRow = -1
                        mstrCurName = ""
                    End If
                    lst.RemoveRange(value, lst.Count - value)
                    mobjHoverCell = Nothing
                End If
                Do While lst.Count < value AndAlso mobjTemplate IsNot Nothing
                    lst.Add(CType(mobjTemplate.Row.fncClone(Me, lst.Count), Row))
                Loop
                mintTopRow = Math.Max(0, Math.Min(mintTopRow, lst.Count - fncVisibleRows()))
                subUpdateScroll()
                subPlaceEditor()
                Invalidate()
            End Set
        End Property

        Default Public ReadOnly Property Item(rowIndex As Integer, cellName As String) As Cell
            Get
                Dim cel As Cell = mobjRows(rowIndex).Cells.fncFind(cellName)
                If cel Is Nothing Then Throw New ArgumentException("セル名がありません: " & cellName, NameOf(cellName))
                Return cel
            End Get
        End Property

        Public ReadOnly Property CurrentCell As Cell
            Get
                If mintCurRow < 0 Then Return Nothing
                Return mobjRows(mintCurRow).Cells.fncFind(mstrCurName)
            End Get
        End Property

        Public ReadOnly Property CurrentRow As Row
            Get
                If mintCurRow < 0 Then Return Nothing
                Return mobjRows(mintCurRow)
            End Get
        End Property

        ''' <summary>設定すると (現在セルを検証してから) そのセルへ移る。無い位置は無視</summary>
        Public Property CurrentCellPosition As CellPosition
            Get
                Return New CellPosition(mintCurRow, mstrCurName)
            End Get
            Set(value As CellPosition)
                fncMoveTo(value.mintRow, value.mstrName, True)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
#End Region

#Region "現在セルの移動と検証"
        ''' <summary>編集を確定 (編集コントロールの文字を Value へ) して編集を終える</summary>
        Public Function EndEdit() As Boolean
            If mobjEditCell IsNot Nothing Then
                Dim cel As Cell = mobjEditCell
                Dim strText As String = mobjEditor.Text
                subCloseEditor()
                cel.subCommit(strText)
            End If
            Return True
        End Function

        Friend Sub subCancelEdit()
            subCloseEditor()
        End Sub

        Private Function fncCanEnter(objRow As Row, cel As Cell, blnTabStopOnly As Boolean) As Boolean
            Return cel IsNot Nothing AndAlso objRow.Selectable AndAlso cel.Selectable AndAlso cel.Enabled AndAlso
                (cel.TabStop OrElse Not blnTabStopOnly)
        End Function

        Private Function fncTabOrder(objRow As Row) As List(Of Cell)
            Return objRow.Cells.OrderBy(Function(c) c.TabIndex).ToList()
        End Function

        ''' <summary>現在セルの CellValidating。Cancel なら False (編集は続ける)、でなければ編集を確定して True</summary>
        Private Function fncValidateCurrent() As Boolean
            Dim cel As Cell = CurrentCell
            If cel Is Nothing Then Return True
            Dim e As New CellValidatingEventArgs(If(mobjEditCell Is Nothing, cel.fncText(True), mobjEditor.Text))
            mintValidating += 1
            Try
                RaiseEvent CellValidating(Me, e)
            Finally
                mintValidating -= 1
            End Try
            If e.Cancel Then
                If Not mblnLeaving Then subFocusEditor()
                Return False
            End If
            EndEdit()
            If Not mblnLeaving Then subRestoreFocus()
            Return True
        End Function

        ''' <summary>指定セルへ移る (blnValidate: 先に現在セルを検証)。移れたら CellEnter</summary>
        Friend Function fncMoveTo(intRow As Integer, strName As String, blnValidate As Boolean) As Boolean
            If intRow < 0 OrElse intRow >= RowCount OrElse mobjRows(intRow).Cells.fncFind(strName) Is Nothing Then Return False
            If intRow = mintCurRow AndAlso strName = mstrCurName Then Return True
            If blnValidate Then
                If Not fncValidateCurrent() OrElse intRow >= RowCount Then Return False
            Else
                subCloseEditor()
            End If
            mintCurRow = intRow
            mstrCurName = strName
            subEnsureVisible(intRow)
            Invalidate()
            RaiseEvent CellEnter(Me, New CellEventArgs(intRow, strName))
            subRestoreFocus()
            Return True
        End Function

        ''' <summary>検証のあと、TabIndex 順で次 (前) の入れるセルへ。行の端では次 (前) の行へ</summary>
        Friend Sub subMoveCell(blnForward As Boolean, blnTabStopOnly As Boolean)
            If mintCurRow < 0 Then
                subMoveFirst()
                Return
            End If
            If Not fncValidateCurrent() OrElse mintCurRow < 0 Then Return
            Dim intRow As Integer = mintCurRow
            Dim lst As List(Of Cell) = fncTabOrder(mobjRows(intRow))
            Dim intPos As Integer = lst.FindIndex(Function(c) c.Name = mstrCurName)
            Do
                intPos += If(blnForward, 1, -1)
                If intPos < 0 OrElse intPos >= lst.Count Then
                    intRow += If(blnForward, 1, -1)
                    If intRow < 0 OrElse intRow >= RowCount Then Return
                    lst = fncTabOrder(mobjRows(intRow))
                    intPos = If(blnForward, 0, lst.Count - 1)
                End If
                If intPos >= 0 AndAlso intPos < lst.Count AndAlso fncCanEnter(mobjRows(intRow), lst(intPos), blnTabStopOnly) Then
                    fncMoveTo(intRow, lst(intPos).Name, False)
                    Return
                End If
            Loop
        End Sub

        Friend Sub subMoveFirst()
            Dim intRow As Integer = Math.Max(mintCurRow, 0)
            If intRow >= RowCount Then Return
            For Each cel As Cell In fncTabOrder(mobjRows(intRow))
                If fncCanEnter(mobjRows(intRow), cel, False) Then
                    fncMoveTo(intRow, cel.Name, True)
                    Return
                End If
            Next
        End Sub

        ''' <summary>上 (下) の行の同じセルへ (入れない行は飛ばす)</summary>
        Friend Sub subMoveRow(intStep As Integer)
            If mintCurRow < 0 Then Return
            Dim intRow As Integer = mintCurRow + intStep
            Do While intRow >= 0 AndAlso intRow < RowCount
                If fncCanEnter(mobjRows(intRow), mobjRows(intRow).Cells.fncFind(mstrCurName), False) Then
                    fncMoveTo(intRow, mstrCurName, True)
                    Return
                End If
                intRow += intStep
            Loop
        End Sub
#End Region

#Region "編集"
        ''' <summary>現在セルの編集を始める (blnWithText: 今の値を入れて全選択、False: 空から)</summary>
        Friend Function fncBeginEdit(blnWithText As Boolean) As Boolean
            If mobjEditCell IsNot Nothing Then Return True
            Dim cel As Cell = CurrentCell
            If cel Is Nothing OrElse mblnReadOnly OrElse cel.ReadOnly OrElse Not cel.Enabled OrElse Not cel.blnEditable Then Return False
            Dim ctl As Control
            Dim strText As String = If(blnWithText, cel.fncText(True), "")
            If TypeOf cel Is NumericUpDownCell Then
                Dim num As NumericUpDownCell = CType(cel, NumericUpDownCell)
                Dim decVal As Decimal = If(num.Value Is Nothing, 0D, CDec(num.Value))
                With mobjNumEditor
                    .DecimalPlaces = num.DecimalPlaces
                    .Minimum = Decimal.MinValue
                    .Maximum = num.Maximum
                    .Minimum = num.Minimum
                    .Value = Math.Min(Math.Max(decVal, num.Minimum), num.Maximum)
                    .subSetText(strText)
                End With
                ctl = mobjNumEditor
            Else
                mobjTxtEditor.Text = strText
                ctl = mobjTxtEditor
            End If
            ctl.Font = Font
            ctl.ForeColor = If(cel.Style.ForeColor.IsEmpty, ForeColor, cel.Style.ForeColor)
            mobjEditCell = cel
            mobjEditor = ctl
            mstrRejected = Nothing
            subPlaceEditor()
            ctl.Visible = True
            RaiseEvent EditingControlShowing(Me, New EditingControlShowingEventArgs(ctl))
            subFocusEditor()
            If blnWithText Then fncEditBox().SelectAll() Else fncEditBox().SelectionStart = strText.Length
            Invalidate()
            Return True
        End Function

        Private Sub subCloseEditor()
            If mobjEditCell Is Nothing Then Return
            Dim ctl As Control = mobjEditor
            mobjEditCell = Nothing
            mobjEditor = Nothing
            If ctl.ContainsFocus AndAlso Not mblnLeaving Then Focus()
            ctl.Visible = False
            Invalidate()
        End Sub

        Private Function fncEditBox() As TextBox
            If mobjEditor Is mobjNumEditor Then Return mobjNumEditor.fncEditBox()
            Return mobjTxtEditor
        End Function

        ' 編集コントロールへフォーカスを戻す (選択範囲はそのまま)
        Private Sub subFocusEditor()
            If mobjEditCell IsNot Nothing Then fncEditBox().Focus()
        End Sub

        Private Sub subPlaceEditor()
            If mobjEditCell Is Nothing Then Return
            Dim rc As Rectangle = fncCellRect(mintCurRow, mobjEditCell)
            rc.Inflate(-2, -2)
            If mintCurRow < mintTopRow OrElse rc.Bottom > ClientSize.Height Then rc.Location = New Point(-5000, -5000)
            If mobjEditor Is mobjNumEditor Then
                mobjNumEditor.SetBounds(rc.X, rc.Y + Math.Max(0, (rc.Height - mobjNumEditor.Height) \ 2), rc.Width, 0,
                                        BoundsSpecified.Location Or BoundsSpecified.Width)
            Else
                mobjTxtEditor.Bounds = rc
            End If
        End Sub

        Private Sub subEditorKeyDown(e As KeyEventArgs)
            If mobjEditor Is mobjNumEditor Then mobjNumEditor.subKeyDown(e) Else mobjTxtEditor.subKeyDown(e)
        End Sub

        Friend Sub subCellValueChanged(cel As Cell)
            ' 編集中のセルに値が入ったら編集コントロールにも反映する
            If cel Is mobjEditCell Then
                fncEditBox().Text = cel.fncText(True)
                fncEditBox().SelectionStart = fncEditBox().TextLength
            End If
            Invalidate()
        End Sub
#End Region

#Region "キー・マウス・フォーカス"
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            Dim act As IAction = Nothing
            If CurrentCell Is Nothing OrElse ShortcutKeyManager Is Nothing OrElse
                Not ShortcutKeyManager.mdicKeys.TryGetValue(keyData, act) Then
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
            If mobjEditCell IsNot Nothing Then
                ' 編集中の ←→ と F2 は編集コントロールのもの
                If keyData = Keys.Left OrElse keyData = Keys.Right OrElse keyData = Keys.F2 Then Return MyBase.ProcessCmdKey(msg, keyData)
                ' フォームの KeyDown ハンドラが先。Handled ならグリッドは何もしない
                Dim e As New KeyEventArgs(keyData)
                subEditorKeyDown(e)
                If e.Handled Then Return True
            End If
            act.Execute(Me)
            Return True
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            ' Home (一覧の呼出し) は編集を始めて編集コントロールの KeyDown へ渡す
            If Not e.Handled AndAlso e.KeyData = Keys.Home AndAlso mobjEditCell Is Nothing AndAlso fncBeginEdit(True) Then
                subEditorKeyDown(e)
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            Dim cel As Cell = CurrentCell
            If e.Handled OrElse cel Is Nothing OrElse mobjEditCell IsNot Nothing OrElse Char.IsControl(e.KeyChar) Then Return
            If TypeOf cel Is ButtonCell OrElse TypeOf cel Is CheckBoxCell Then
                If e.KeyChar = " "c AndAlso cel.Enabled Then
                    RaiseEvent CellContentClick(Me, New CellEventArgs(mintCurRow, mstrCurName))
                    subRestoreFocus()
                End If
                e.Handled = True
            ElseIf fncBeginEdit(False) Then
                ' 最初の 1 文字も編集コントロールの KeyPress を通す
                If mobjEditor Is mobjNumEditor Then mobjNumEditor.subKeyPress(e) Else mobjTxtEditor.subKeyPress(e)
                e.Handled = True
            End If
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            If mobjEditCell IsNot Nothing Then
                ' 編集中にグリッドへフォーカスが来たら (Focus() / ActiveControl =) 編集コントロールへ戻す
                If mintValidating = 0 Then
                    BeginInvoke(New MethodInvoker(Sub()
                                                      If Focused AndAlso mobjEditCell IsNot Nothing Then subFocusEditor()
                                                  End Sub))
                End If
            ElseIf mintCurRow < 0 AndAlso RowCount > 0 AndAlso Not mblnMouseFocus Then
                subMoveFirst()
            End If
            Invalidate()
        End Sub

        ''' <summary>
        ''' フォームのどこにもフォーカスが無ければ (Mono はウィンドウマネージャが無いと、モーダル画面を閉じても
        ''' フォーカスを戻さない) グリッド、編集中なら編集コントロールへ戻す。フォームのハンドラを呼んだあとに使う
        ''' </summary>
        Friend Sub subRestoreFocus()
            Dim frm As Form = FindForm()
            If frm Is Nothing OrElse frm.ContainsFocus OrElse Not frm.Visible OrElse Not CanFocus OrElse
                Application.OpenForms.Cast(Of Form)().Any(Function(f) f IsNot frm AndAlso f.Visible AndAlso f.Modal) Then Return
            If mobjEditCell IsNot Nothing Then subFocusEditor() Else Focus()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        ''' <summary>
        ''' フォーカスがグリッドの外へ出るときも編集中のセルを検証する。通れば確定、通らなければ編集を残し、
        ''' 移動が終わってから編集コントロールへフォーカスを戻す (Mono は Validating の Cancel と、その中の Focus() で
        ''' 検証を繰り返すため、移動そのものは止めない。同じ文字のまま出るときは検証し直さない)
        ''' </summary>
        Protected Overrides Sub OnValidating(e As CancelEventArgs)
            MyBase.OnValidating(e)
            If mintValidating > 0 OrElse mobjEditCell Is Nothing OrElse mobjEditor.Text = mstrRejected Then Return
            mblnLeaving = True
            Try
                If Not fncValidateCurrent() AndAlso mobjEditCell IsNot Nothing Then
                    mstrRejected = mobjEditor.Text
                    BeginInvoke(New MethodInvoker(Sub() subFocusEditor()))
                End If
            Finally
                mblnLeaving = False
            End Try
        End Sub

        Private Function fncHitTest(pt As Point, ByRef intRow As Integer) As Cell
            Dim intH As Integer = fncRowHeight()
            If pt.Y < fncHeaderHeight() OrElse intH <= 0 Then Return Nothing
            intRow = mintTopRow + (pt.Y - fncHeaderHeight()) \ intH
            If intRow >= RowCount Then Return Nothing
            For Each cel As Cell In mobjRows(intRow).Cells
                If fncCellRect(intRow, cel).Contains(pt) Then Return cel
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            mobjPressCell = Nothing
            If Not ContainsFocus Then
                mblnMouseFocus = True
                Focus()
                mblnMouseFocus = False
            End If
            Dim intRow As Integer
            Dim cel As Cell = fncHitTest(e.Location, intRow)
            If e.Button <> MouseButtons.Left OrElse Not fncCanEnter(If(cel Is Nothing, Nothing, mobjRows(intRow)), cel, False) Then Return
            If fncMoveTo(intRow, cel.Name, True) AndAlso CurrentCell Is cel Then mobjPressCell = cel
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim cel As Cell = mobjPressCell
            Dim intRow As Integer
            mobjPressCell = Nothing
            If cel IsNot Nothing AndAlso fncHitTest(e.Location, intRow) Is cel AndAlso
                (TypeOf cel Is ButtonCell OrElse TypeOf cel Is CheckBoxCell) Then
                RaiseEvent CellContentClick(Me, New CellEventArgs(intRow, cel.Name))
                subRestoreFocus()
            End If
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim intRow As Integer
            Dim cel As Cell = fncHitTest(e.Location, intRow)
            ' ダブルクリック (一覧の呼出し) は編集を始めて編集コントロールの DoubleClick へ渡す
            If cel IsNot Nothing AndAlso cel Is CurrentCell AndAlso mobjEditCell Is Nothing AndAlso fncBeginEdit(True) Then
                If mobjEditor Is mobjNumEditor Then mobjNumEditor.subDoubleClick() Else mobjTxtEditor.subDoubleClick()
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim intRow As Integer
            Dim cel As Cell = fncHitTest(e.Location, intRow)
            If cel Is mobjHoverCell Then Return
            mobjHoverCell = cel
            mobjToolTip.SetToolTip(Me, If(cel Is Nothing, "", cel.ToolTipText))
            If cel IsNot Nothing Then RaiseEvent CellMouseEnter(Me, New CellEventArgs(intRow, cel.Name))
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            mobjHoverCell = Nothing
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            subScrollTo(mintTopRow - Math.Sign(e.Delta))
        End Sub
#End Region

#Region "配置・スクロール"
        Private Function fncRowHeight() As Integer
            If mobjTemplate Is Nothing Then Return 21
            Return Math.Max(1, CInt(mobjTemplate.Row.Height * msngScaleY))
        End Function

        Private Function fncHeaderHeight() As Integer
            Return mobjHeaders.mlstSections.Sum(Function(s) CInt(s.Height * msngScaleY))
        End Function

        Private Function fncVisibleRows() As Integer
            Return Math.Max(1, (ClientSize.Height - fncHeaderHeight()) \ fncRowHeight())
        End Function

        ''' <summary>セルの位置と大きさ (フォームの自動拡大率を掛ける) + 行の上端 intY</summary>
        Private Function fncScaled(cel As Cell, intY As Integer) As Rectangle
            Dim intX As Integer = CInt(cel.Location.X * msngScaleX)
            Dim intTop As Integer = CInt(cel.Location.Y * msngScaleY)
            Return New Rectangle(intX, intY + intTop, CInt((cel.Location.X + cel.Size.Width) * msngScaleX) - intX,
                                 CInt((cel.Location.Y + cel.Size.Height) * msngScaleY) - intTop)
        End Function

        Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
            MyBase.ScaleControl(factor, specified)
            msngScaleX *= factor.Width
            msngScaleY *= factor.Height
            subUpdateScroll()
            subPlaceEditor()
            Invalidate()
        End Sub

        Private Function fncCellRect(intRow As Integer, cel As Cell) As Rectangle
            Return fncScaled(cel, fncHeaderHeight() + (intRow - mintTopRow) * fncRowHeight())
        End Function

        Private Sub subScrollTo(intTop As Integer)
            intTop = Math.Max(0, Math.Min(intTop, RowCount - fncVisibleRows()))
            If intTop = mintTopRow Then Return
            mintTopRow = intTop
            subUpdateScroll()
            subPlaceEditor()
            Invalidate()
        End Sub

        Private Sub subEnsureVisible(intRow As Integer)
            If intRow < mintTopRow Then
                subScrollTo(intRow)
            ElseIf intRow >= mintTopRow + fncVisibleRows() Then
                subScrollTo(intRow - fncVisibleRows() + 1)
            End If
        End Sub

        Private Sub subUpdateScroll()
            Dim intVisible As Integer = fncVisibleRows()
            mobjVScroll.Visible = (menmScrollBars = ScrollBars.Vertical OrElse menmScrollBars = ScrollBars.Both)
            mobjVScroll.SetBounds(ClientSize.Width - SystemInformation.VerticalScrollBarWidth, 0,
                                  SystemInformation.VerticalScrollBarWidth, ClientSize.Height)
            mobjVScroll.Maximum = Math.Max(0, RowCount - 1)
            mobjVScroll.LargeChange = intVisible
            mobjVScroll.Value = Math.Min(mintTopRow, mobjVScroll.Maximum)
            mobjVScroll.Enabled = RowCount > intVisible
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            subUpdateScroll()
            subPlaceEditor()
        End Sub
#End Region

#Region "描画"
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim intY As Integer = 0
            g.Clear(BackColor)
            For Each sec As ColumnHeaderSection In mobjHeaders.mlstSections
                For Each cel As Cell In sec.Cells
                    Dim rc As Rectangle = fncScaled(cel, intY)
                    g.FillRectangle(SystemBrushes.Control, rc)
                    g.DrawRectangle(SystemPens.ControlDark, rc.X, rc.Y, rc.Width - 1, rc.Height - 1)
                    TextRenderer.DrawText(g, cel.fncText(False), Font, rc, SystemColors.ControlText,
                                          TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
                Next
                intY += CInt(sec.Height * msngScaleY)
            Next
            g.SetClip(New Rectangle(0, intY, ClientSize.Width, ClientSize.Height - intY))
            For intRow As Integer = mintTopRow To Math.Min(RowCount - 1, mintTopRow + fncVisibleRows())
                For Each cel As Cell In mobjRows(intRow).Cells
                    subPaintCell(g, mobjRows(intRow), cel, fncCellRect(intRow, cel))
                Next
            Next
            If CurrentCell IsNot Nothing Then
                Dim rc As Rectangle = fncCellRect(mintCurRow, CurrentCell)
                Using pen As New Pen(If(ContainsFocus, Color.Blue, Color.Gray), 2)
                    g.DrawRectangle(pen, rc.X + 1, rc.Y + 1, rc.Width - 2, rc.Height - 2)
                End Using
            End If
            MyBase.OnPaint(e)
        End Sub

        Private Sub subPaintCell(g As Graphics, objRow As Row, cel As Cell, rc As Rectangle)
            Dim sty As CellStyle = cel.Style
            Dim styGrad As CellStyle = sty
            If sty.GradientStyle = GradientStyle.NotSet AndAlso objRow.BackColor.IsEmpty AndAlso objRow.Index Mod 2 = 1 Then
                styGrad = AlternatingRowsDefaultCellStyle
            End If
            If styGrad.blnGradient Then
                Using br As New LinearGradientBrush(rc, styGrad.GradientColors(0), styGrad.GradientColors(1),
                                                   If(styGrad.GradientDirection = GradientDirection.Horizontal, LinearGradientMode.Horizontal, LinearGradientMode.Vertical))
                    g.FillRectangle(br, rc)
                End Using
            Else
                Dim colBack As Color = Color.White
                If Not cel.Enabled Then
                    colBack = If(sty.DisabledBackColor.IsEmpty, Color.Gainsboro, sty.DisabledBackColor)
                ElseIf Not sty.BackColor.IsEmpty Then
                    colBack = sty.BackColor
                ElseIf Not objRow.BackColor.IsEmpty Then
                    colBack = objRow.BackColor
                ElseIf objRow.Index Mod 2 = 1 AndAlso Not AlternatingRowsDefaultCellStyle.BackColor.IsEmpty Then
                    colBack = AlternatingRowsDefaultCellStyle.BackColor
                End If
                Using br As New SolidBrush(colBack)
                    g.FillRectangle(br, rc)
                End Using
            End If

            Dim colFore As Color = If(sty.ForeColor.IsEmpty, ForeColor, sty.ForeColor)
            If Not cel.Enabled Then colFore = SystemColors.GrayText
            If TypeOf cel Is CheckBoxCell Then
                ControlPaint.DrawCheckBox(g, New Rectangle(rc.X + (rc.Width - 13) \ 2, rc.Y + (rc.Height - 13) \ 2, 13, 13),
                                          If(CType(cel, CheckBoxCell).blnChecked, ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
            ElseIf TypeOf cel Is ButtonCell Then
                Dim rcBtn As Rectangle = Rectangle.Inflate(rc, -2, -2)
                ControlPaint.DrawButton(g, rcBtn, If(cel.Enabled, ButtonState.Normal, ButtonState.Inactive))
                TextRenderer.DrawText(g, cel.fncText(False), Font, rcBtn, colFore, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            ElseIf cel IsNot mobjEditCell Then
                TextRenderer.DrawText(g, cel.fncText(False), Font, Rectangle.Inflate(rc, -3, 0), colFore,
                                      TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix Or
                                      TextFormatFlags.EndEllipsis Or If(TypeOf cel Is NumericUpDownCell, TextFormatFlags.Right, TextFormatFlags.Left))
            End If
            g.DrawRectangle(Pens.Silver, rc.X, rc.Y, rc.Width - 1, rc.Height - 1)
        End Sub
#End Region

    End Class

End Namespace
