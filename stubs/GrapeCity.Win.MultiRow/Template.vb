' 代用品: GrapeCity MultiRow (GrapeCity.Win.MultiRow.dll) のテンプレートと行の型
'   Template, Section, Row, ColumnHeaderSection, CellCollection, RowCollection, ColumnHeaderSectionCollection.
' 製品のコードではない。frmH0322MT が使う範囲だけを自作したもの。

Namespace GrapeCity.Win.MultiRow

    ''' <summary>
    ''' 定義体: Row.Cells に 1 行分のセル、ColumnHeaders に見出しを並べる (派生クラスのコンストラクタで作る)。
    ''' GcMultiRow.Template に渡すと、グリッドは行と見出しをこの複製で作る。
    ''' </summary>
    Public Class Template
        Inherits System.ComponentModel.Component

        Public ReadOnly Property Row As Row = New Row()
        Public ReadOnly Property ColumnHeaders As ColumnHeaderSectionCollection = New ColumnHeaderSectionCollection()
    End Class

    ''' <summary>セルの並び (行 / 見出し)。高さは一番下のセルの下端</summary>
    Public Class Section
        Private mobjCells As CellCollection
        Private mcolBack As Color
        Private mblnSelectable As Boolean = True
        Friend mintIndex As Integer = -1
        Friend mobjGrid As GcMultiRow

        Friend Sub New()
            mobjCells = New CellCollection(Me)
        End Sub

        Public ReadOnly Property Cells As CellCollection
            Get
                Return mobjCells
            End Get
        End Property

        ''' <summary>グリッドでの行番号 (0 から)</summary>
        Public ReadOnly Property Index As Integer
            Get
                Return mintIndex
            End Get
        End Property

        Public Property BackColor As Color
            Get
                Return mcolBack
            End Get
            Set(value As Color)
                mcolBack = value
                If mobjGrid IsNot Nothing Then mobjGrid.Invalidate()
            End Set
        End Property

        Public Property Selectable As Boolean
            Get
                Return mblnSelectable
            End Get
            Set(value As Boolean)
                mblnSelectable = value
                If mobjGrid IsNot Nothing Then mobjGrid.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Here the height is worked out rather than set as in MultiRow: a lowest cell at Y 20 with
        ''' height 21 gives 41, and a section with no cells gives 0.
        ''' </summary>
        Friend ReadOnly Property Height As Integer
            Get
                Dim intH As Integer = 0
                For Each cel As Cell In mobjCells
                    intH = Math.Max(intH, cel.Location.Y + cel.Size.Height)
                Next
                Return intH
            End Get
        End Property

        Friend Function fncClone(objGrid As GcMultiRow, intIndex As Integer) As Section
            Dim sec As Section = CType(MemberwiseClone(), Section)
            sec.mobjCells = New CellCollection(sec)
            For Each cel As Cell In mobjCells
                sec.mobjCells.Add(cel.fncClone())
            Next
            sec.mobjGrid = objGrid
            sec.mintIndex = intIndex
            Return sec
        End Function
    End Class

    ''' <summary>明細の 1 行</summary>
    Public Class Row
        Inherits Section
    End Class

    ''' <summary>列見出し (Cells(i).Value = 見出し文字)</summary>
    Public Class ColumnHeaderSection
        Inherits Section
    End Class

    Public Class CellCollection
        Implements IEnumerable(Of Cell)

        Private ReadOnly mlstCells As New List(Of Cell)
        Private ReadOnly mobjSection As Section

        Friend Sub New(objSection As Section)
            mobjSection = objSection
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Cell
            Get
                Return mlstCells(index)
            End Get
        End Property

        ''' <summary>テンプレートを作るときにセルを足す</summary>
        Public Sub Add(cell As Cell)
            cell.mobjSection = mobjSection
            mlstCells.Add(cell)
        End Sub

        Friend ReadOnly Property Count As Integer
            Get
                Return mlstCells.Count
            End Get
        End Property

        Friend Function fncFind(strName As String) As Cell
            Return mlstCells.Find(Function(c) c.Name = strName)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Cell) Implements IEnumerable(Of Cell).GetEnumerator
            Return mlstCells.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mlstCells.GetEnumerator()
        End Function
    End Class

    Public Class RowCollection
        Friend ReadOnly mlstRows As New List(Of Row)

        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return mlstRows(index)
            End Get
        End Property
    End Class

    Public Class ColumnHeaderSectionCollection
        Friend ReadOnly mlstSections As New List(Of ColumnHeaderSection)

        Default Public ReadOnly Property Item(index As Integer) As ColumnHeaderSection
            Get
                Return mlstSections(index)
            End Get
        End Property

        ''' <summary>テンプレートを作るときに見出しを足す</summary>
        Public Sub Add(section As ColumnHeaderSection)
            mlstSections.Add(section)
        End Sub
    End Class

End Namespace
