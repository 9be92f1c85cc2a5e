' 代用品: GrapeCity MultiRow (GrapeCity.Win.MultiRow.dll) のセル関係の型
'   Cell, NumericUpDownCell, TextBoxCell, ButtonCell, CheckBoxCell, CellStyle, GradientStyle,
'   GradientDirection, EditMode, CellPosition.
' 製品のコードではない。frmH0322MT が使う範囲だけを、GcMultiRow.vb のグリッドと組んで自作したもの。
Imports System.Globalization

Namespace GrapeCity.Win.MultiRow

    ''' <summary>
    ''' セル。テンプレート上では定義 (名前・位置・タブ順)、グリッドの行上では値を持つ。
    ''' このクラスそのものは見出しセル (Value = 見出し文字) として使う。
    ''' </summary>
    Public Class Cell
        Private mobjValue As Object
        Private mblnEnabled As Boolean = True
        Private mblnSelectable As Boolean = True
        Private mobjStyle As CellStyle
        Friend mobjSection As Section               ' 所属する行 / 見出し

        Public Sub New()
            mobjStyle = New CellStyle With {.mobjOwner = Me}
        End Sub

        Public Property Name As String = ""
        Public Property TabIndex As Integer
        Public Property TabStop As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property ToolTipText As String = ""
        ''' <summary>行 (セクション) の中での位置と大きさ</summary>
        Public Property Location As Point
        Public Property Size As Size

        Public Overridable Property Value As Object
            Get
                Return mobjValue
            End Get
            Set(value As Object)
                mobjValue = value
                If Grid IsNot Nothing Then Grid.subCellValueChanged(Me)
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return mblnEnabled
            End Get
            Set(value As Boolean)
                mblnEnabled = value
                subRepaint()
            End Set
        End Property

        Public Property Selectable As Boolean
            Get
                Return mblnSelectable
            End Get
            Set(value As Boolean)
                mblnSelectable = value
                subRepaint()
            End Set
        End Property

        Public ReadOnly Property Style As CellStyle
            Get
                Return mobjStyle
            End Get
        End Property

        Friend ReadOnly Property Grid As GcMultiRow
            Get
                If mobjSection Is Nothing Then Return Nothing
                Return mobjSection.mobjGrid
            End Get
        End Property

        Friend Sub subRepaint()
            If Grid IsNot Nothing Then Grid.Invalidate()
        End Sub

        ''' <summary>キー入力で編集できる種類か (TextBoxCell / NumericUpDownCell)</summary>
        Friend Overridable ReadOnly Property blnEditable As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>表示文字 (blnEdit = True: 編集・検証用の文字、桁区切りなし)</summary>
        Friend Overridable Function fncText(blnEdit As Boolean) As String
            If mobjValue Is Nothing OrElse IsDBNull(mobjValue) Then Return ""
            Return CStr(mobjValue)
        End Function

        ''' <summary>編集した文字を値に確定する</summary>
        Friend Overridable Sub subCommit(strText As String)
            Value = strText
        End Sub

        Friend Function fncClone() As Cell
            Dim cel As Cell = CType(MemberwiseClone(), Cell)
            cel.mobjStyle = mobjStyle.fncClone(cel)
            cel.mobjSection = Nothing
            Return cel
        End Function
    End Class

    ''' <summary>数値セル: 値は Decimal (空なら Nothing)。NumericUpDownEditingControl で編集する</summary>
    Public Class NumericUpDownCell
        Inherits Cell

        Public Property DecimalPlaces As Integer
        Public Property Minimum As Decimal = 0D
        Public Property Maximum As Decimal = 100D
        ''' <summary>表示に桁区切りを付ける (編集中と検証の文字には付けない)</summary>
        Public Property ThousandsSeparator As Boolean

        Public Overrides Property Value As Object
            Get
                Return MyBase.Value
            End Get
            Set(value As Object)
                If value Is Nothing OrElse IsDBNull(value) Then
                    MyBase.Value = Nothing
                Else
                    MyBase.Value = CDec(value)
                End If
            End Set
        End Property

        Friend Overrides ReadOnly Property blnEditable As Boolean
            Get
                Return True
            End Get
        End Property

        Friend Overrides Function fncText(blnEdit As Boolean) As String
            If Value Is Nothing Then Return ""
            Return CDec(Value).ToString(If(ThousandsSeparator AndAlso Not blnEdit, "N", "F") & DecimalPlaces.ToString())
        End Function

        Friend Overrides Sub subCommit(strText As String)
            Dim decVal As Decimal
            strText = strText.Replace(",", "").Trim()
            If strText = "" OrElse strText = "-" Then
                Value = Nothing
            ElseIf Decimal.TryParse(strText, NumberStyles.Number, CultureInfo.CurrentCulture, decVal) Then
                Value = Math.Min(Math.Max(decVal, Minimum), Maximum)
            End If
        End Sub
    End Class

    ''' <summary>文字セル: 値は String。TextBox で編集する</summary>
    Public Class TextBoxCell
        Inherits Cell

        Friend Overrides ReadOnly Property blnEditable As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    ''' <summary>ボタンセル: Value を表題に描く。クリック / Space で CellContentClick</summary>
    Public Class ButtonCell
        Inherits Cell
    End Class

    ''' <summary>チェックセル: 値が 0 以外ならチェック表示。クリック / Space で CellContentClick (値は変えない)</summary>
    Public Class CheckBoxCell
        Inherits Cell

        ''' <summary>
        ''' Unlike MultiRow, clicking does not toggle the value; True or any non-zero number shows
        ''' as checked, while Nothing or non-numeric text shows as unchecked.
        ''' </summary>
        Friend ReadOnly Property blnChecked As Boolean
            Get
                Return IsNumeric(Value) AndAlso CDec(Value) <> 0D
            End Get
        End Property
    End Class

    ''' <summary>セルの表示スタイル (Color.Empty = 未設定)</summary>
    Public Class CellStyle
        Private mcolBack As Color
        Private mcolFore As Color
        Private mcolDisabledBack As Color
        Private mcolGradient As Color()
        Private menmDirection As GradientDirection
        Private menmGradientStyle As GradientStyle = GradientStyle.NotSet
        Friend mobjOwner As Object                  ' Cell または GcMultiRow (再描画先)

        Public Property BackColor As Color
            Get
                Return mcolBack
            End Get
            Set(value As Color)
                mcolBack = value
                subRepaint()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return mcolFore
            End Get
            Set(value As Color)
                mcolFore = value
                subRepaint()
            End Set
        End Property

        Public Property DisabledBackColor As Color
            Get
                Return mcolDisabledBack
            End Get
            Set(value As Color)
                mcolDisabledBack = value
                subRepaint()
            End Set
        End Property

        Public Property GradientColors As Color()
            Get
                Return mcolGradient
            End Get
            Set(value As Color())
                mcolGradient = value
                subRepaint()
            End Set
        End Property

        Public Property GradientDirection As GradientDirection
            Get
                Return menmDirection
            End Get
            Set(value As GradientDirection)
                menmDirection = value
                subRepaint()
            End Set
        End Property

        Public Property GradientStyle As GradientStyle
            Get
                Return menmGradientStyle
            End Get
            Set(value As GradientStyle)
                menmGradientStyle = value
                subRepaint()
            End Set
        End Property

        ''' <summary>GradientColors で塗るか (NotSet / None / Solid 以外)</summary>
        Friend ReadOnly Property blnGradient As Boolean
            Get
                Return menmGradientStyle <> GradientStyle.NotSet AndAlso menmGradientStyle <> GradientStyle.None AndAlso
                    menmGradientStyle <> GradientStyle.Solid AndAlso mcolGradient IsNot Nothing AndAlso mcolGradient.Length >= 2
            End Get
        End Property

        Friend Function fncClone(objOwner As Object) As CellStyle
            Dim sty As CellStyle = CType(MemberwiseClone(), CellStyle)
            sty.mobjOwner = objOwner
            Return sty
        End Function

        Private Sub subRepaint()
            If TypeOf mobjOwner Is Cell Then
                CType(mobjOwner, Cell).subRepaint()
            ElseIf TypeOf mobjOwner Is Control Then
                CType(mobjOwner, Control).Invalidate()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' 背景の塗り方。NotSet: 行の既定 (奇数行は AlternatingRowsDefaultCellStyle) に従う、
    ''' None / Solid: BackColor (無効時 DisabledBackColor) で塗る、それ以外の値 (このプログラムは CType(2, …)): GradientColors のグラデーション
    ''' </summary>
    Public Enum GradientStyle
        NotSet = -1
        None = 0
        Solid = 1
    End Enum

    ''' <summary>グラデーションの向き: 0 = 横、それ以外 = 縦</summary>
    Public Enum GradientDirection
        Horizontal = 0
    End Enum

    ''' <summary>編集開始の仕方: 文字キーか F2 / Home / ダブルクリックで編集を始める</summary>
    Public Enum EditMode
        ''' <summary>
        ''' Only this one value is defined here, while MultiRow's EditMode also has others, such as
        ''' EditOnEnter and EditProgrammatically.
        ''' </summary>
        EditOnKeystrokeOrShortcutKey = 0
    End Enum

    ''' <summary>セル位置 (行 index + セル名)</summary>
    Public Structure CellPosition
        Friend mintRow As Integer
        Friend mstrName As String

        Public Sub New(rowIndex As Integer, cellName As String)
            mintRow = rowIndex
            mstrName = cellName
        End Sub
    End Structure

End Namespace
