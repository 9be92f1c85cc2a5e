Imports GrapeCity.Win.MultiRow

''' <summary>
''' 仕入明細 (mrsMeisai) の定義体。1 伝票行 = 2 段 20 セル、列見出しも同じ並び (Cells(10) = メーカー)。
''' タブ順: JAN, MAKER, HINBAN, BUMON, JAN_NM, COLOR, SIZE, TEIKA, KOSU, DKIN, UKIN, UKINS, KISETU, TAG, MAISU
''' (subInitDB が gintTabOrder 等で TabStop / TabIndex を変える)。
''' </summary>
Public Class Template_F0322MT
    Inherits Template

    ''' <summary>
    ''' Cells in the lower line sit at y = 21. A cell added with intLines = 2, such as the delete
    ''' box or the CM button, is 42 high and spans both lines.
    ''' </summary>
    Private Const cintH As Integer = 21                         ' 1 段の高さ

    ''' <summary>
    ''' The cells kept as public fields can be reached directly by other code. DKEI, UKEI, chkDelete
    ''' and CM are only locals in New, so other code reaches them through the row's cells by name.
    ''' </summary>
    Public JAN As NumericUpDownCell
    Public MAKER As NumericUpDownCell
    Public HINBAN As TextBoxCell
    Public BUMON As NumericUpDownCell
    Public JAN_NM As TextBoxCell
    Public COLOR As TextBoxCell
    Public SIZE As TextBoxCell
    Public TEIKA As NumericUpDownCell
    Public KOSU As NumericUpDownCell
    Public DKIN As NumericUpDownCell
    Public UKIN As NumericUpDownCell
    Public UKINS As NumericUpDownCell
    Public KAKERITU As NumericUpDownCell
    Public KISETU As NumericUpDownCell
    Public TAG As NumericUpDownCell
    Public MAISU As NumericUpDownCell

    ''' <summary>
    ''' fncAdd gives this single header section one caption cell per row cell, with the same name,
    ''' location and size. Header cells and row cells therefore share their order and their indexes.
    ''' </summary>
    Private ReadOnly mobjHeader As New ColumnHeaderSection

    Public Sub New()
        ' The section is added once; every fncAdd call below then puts its caption cell into it.
        ColumnHeaders.Add(mobjHeader)
        '                         名前        見出し       X    段  幅  タブ順
        Dim chkDelete As CheckBoxCell = fncAdd(New CheckBoxCell, "chkDelete", "取消", 0, 0, 30, 15, 2)
        ' The box starts unchecked and is left out of the tab order. With intLines = 2 it is 42
        ' high at x = 0, beside both lines of the row.
        chkDelete.Value = 0
        chkDelete.TabStop = False
        JAN = fncNum("JAN", "JANコード", 30, 0, 125, 0, 0D, 9999999999999D, 0, False)
        HINBAN = fncAdd(New TextBoxCell, "HINBAN", "品番", 205, 0, 140, 2)
        BUMON = fncNum("BUMON", "部門", 345, 0, 50, 3, 0D, 9999D, 0, False)
        JAN_NM = fncAdd(New TextBoxCell, "JAN_NM", "商品名", 30, 1, 175, 4)
        COLOR = fncAdd(New TextBoxCell, "COLOR", "カラー", 205, 1, 140, 5)
        SIZE = fncAdd(New TextBoxCell, "SIZE", "サイズ", 345, 1, 200, 6)
        TEIKA = fncNum("TEIKA", "定価", 395, 0, 80, 7, 0D, 9999999D, 0, True)
        ' Quantity and cost price accept negative values down to -99999 and -9999999, while TEIKA
        ' stops at 0.
        KOSU = fncNum("KOSU", "数量", 475, 0, 70, 8, -99999D, 99999D, 0, True)
        DKIN = fncNum("DKIN", "原単価", 545, 0, 90, 9, -9999999D, 9999999D, 0, True)
        ' Cells are indexed in the order they are added, so adding MAKER right after DKIN also
        ' makes it index 10 among the row's cells. Moving this line would shift the index of every
        ' cell added after it.
        MAKER = fncNum("MAKER", "メーカー", 155, 0, 50, 1, 0D, 99D, 0, False)        ' 見出しの Cells(10)
        ' DKEI lies under DKIN in the lower line. It keeps tab index 16, but the loop below takes
        ' it out of the tab order.
        Dim DKEI As NumericUpDownCell = fncNum("DKEI", "原価金額", 545, 1, 90, 16, -999999999D, 999999999D, 0, True)
        UKIN = fncNum("UKIN", "売単価", 635, 0, 90, 10, -9999999D, 9999999D, 0, True)
        Dim UKEI As NumericUpDownCell = fncNum("UKEI", "売価金額", 635, 1, 90, 17, -999999999D, 999999999D, 0, True)
        UKINS = fncNum("UKINS", "税込売価", 725, 0, 90, 11, -9999999D, 9999999D, 0, True)
        ' This is the only cell with one decimal place, and like DKEI and UKEI it is made
        ' read-only below.
        KAKERITU = fncNum("KAKERITU", "掛率", 725, 1, 90, 18, -999D, 999D, 1, False)
        KISETU = fncNum("KISETU", "季節", 815, 0, 50, 12, 0D, 99D, 0, False)
        TAG = fncNum("TAG", "タグ", 865, 0, 50, 13, 0D, 99D, 0, False)
        MAISU = fncNum("MAISU", "枚数", 815, 1, 100, 14, 0D, 9999D, 0, True)
        ' A 60-wide button at x = 915, spanning both lines at the right end of the row. Its Value
        ' is the caption shown on the button.
        Dim CM As ButtonCell = fncAdd(New ButtonCell, "CM", "CM", 915, 0, 60, 19, 2)
        CM.Value = "CM"
        CM.TabStop = False
        ' ReadOnly blocks typing into these three cells. TabStop = False lets Tab skip them even
        ' though they carry tab indexes 16 to 18.
        For Each cel As NumericUpDownCell In {DKEI, UKEI, KAKERITU}
            cel.ReadOnly = True
            cel.TabStop = False
        Next
    End Sub

    ''' <summary>行にセル、見出しに同じ位置の見出しセルを足す (intLine: 0 = 上段, 1 = 下段; intLines: 段数)</summary>
    Private Function fncAdd(Of T As Cell)(cel As T, strName As String, strCaption As String, intX As Integer,
                                         intLine As Integer, intWidth As Integer, intTab As Integer,
                                         Optional intLines As Integer = 1) As T
        ' Because the function is generic, it returns the same typed cell it was given, so callers
        ' keep a NumericUpDownCell or ButtonCell without a cast.
        cel.Name = strName
        ' Lines are stacked by cintH, so intLine = 1 gives y = 21. The height is intLines × 21.
        cel.Location = New System.Drawing.Point(intX, intLine * cintH)
        cel.Size = New System.Drawing.Size(intWidth, intLines * cintH)
        cel.TabIndex = intTab
        Row.Cells.Add(cel)
        ' The caption cell copies the row cell's name, location and size, so its text lines up
        ' exactly above the cell. Point and Size are structures, so later moves of the row cell
        ' don't move the header.
        mobjHeader.Cells.Add(New Cell With {.Name = strName, .Value = strCaption, .Location = cel.Location, .Size = cel.Size})
        Return cel
    End Function

    Private Function fncNum(strName As String, strCaption As String, intX As Integer, intLine As Integer,
                            intWidth As Integer, intTab As Integer, decMin As Decimal, decMax As Decimal,
                            intDecimal As Integer, blnSeparator As Boolean) As NumericUpDownCell
        Dim cel As NumericUpDownCell = fncAdd(New NumericUpDownCell, strName, strCaption, intX, intLine, intWidth, intTab)
        ' Minimum and maximum bound the value the cell takes. DecimalPlaces 0 means whole numbers,
        ' and blnSeparator chooses thousands separators in the display.
        cel.Minimum = decMin
        cel.Maximum = decMax
        cel.DecimalPlaces = intDecimal
        cel.ThousandsSeparator = blnSeparator
        Return cel
    End Function

End Class
