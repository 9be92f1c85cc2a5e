''' <summary>画面の起動: Load と Shown が設定・マスタ・パネルを用意する。</summary>
Public Class StartTests

    <Fact>
    Public Sub Start_FillsHeadPanelKeysCombosAndFocus()
        ' Checks the screen state right after Load and Shown, before any user input.
        RunScreen(
            Sub(frm)
                With frm.CntHP
                    Assert.Equal("仕入伝票入力", .mcntHP_NAME(0))
                    Assert.Equal("H0322MT", .mcntHP_NAME(1))
                    Assert.StartsWith("Ver ", .mcntHP_NAME(2))
                    ' Indexes 4, 6 and 8 of the head panel must all hold "1"; index 9 only needs
                    ' to be non-empty.
                    Assert.Equal("1", .mcntHP_NAME(4))
                    Assert.Equal("1", .mcntHP_NAME(6))
                    Assert.Equal("1", .mcntHP_NAME(8))
                    Assert.False(String.IsNullOrEmpty(.mcntHP_NAME(9)))
                End With
                ' Only these F keys are checked as enabled, and F12 as disabled; the other keys
                ' are not checked.
                For Each i As Integer In {1, 3, 6, 7, 8, 9, 11, 13}
                    Assert.True(frm.CntFP.mcntFPintF_FUNC(i), "F" & i)
                Next
                Assert.False(frm.CntFP.mcntFPintF_FUNC(12))
                Assert.Equal("終了", frm.CntFP.mcntFPstrB_NAME(1))
                Assert.Equal("担当者", frm.CntFP.mcntFPstrB_NAME(13))
                Assert.Equal(2, frm.cboTenpo.Items.Count)
                Assert.Equal(3, frm.cboSiire.Items.Count)
                Assert.Equal(2, frm.cboTanto.Items.Count)
                Assert.Equal("1", frm.txtTenpo.Text)
                ' Focus must start on cboKUBUN once Shown has run.
                Assert.Same(frm.cboKUBUN, frm.ActiveControl)
                '原価計はシステム設定 gblnUse = 1 なので最初から見える (白で隠さない)
                Assert.NotEqual(Color.White, frm.lblTDkei.ForeColor)
            End Sub)
    End Sub

End Class
