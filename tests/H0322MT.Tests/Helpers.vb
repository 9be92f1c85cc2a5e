Imports System.Reflection
Imports Oracle.DataAccess.Client

''' <summary>
''' テスト用の補助: DB の表の控えと戻し、見出しの入力と伝票の開始、明細セルの入力、ダイアログの操作。
''' </summary>
Public Module Helpers

    Public Const C_CONNECT As String = "User Id=h0322mt;Password=h0322mt;Data Source=127.0.0.1:3306/H0322MT"

    '検証用の接続で SQL を実行し、結果の表を返す
    Public Function DbTable(ByVal strSQL As String, ParamArray prm() As Object) As DataTable
        Dim dtb As New DataTable
        Using cnn As New OracleConnection(C_CONNECT)
            cnn.Open()
            Dim cmd As New OracleCommand(strSQL, cnn)
            cmd.BindByName = True
            For i As Integer = 0 To prm.Length - 1 Step 2
                cmd.Parameters.Add(CStr(prm(i)), prm(i + 1))
            Next
            Call New OracleDataAdapter(cmd).Fill(dtb)
            cnn.Close()
        End Using
        Return dtb
    End Function

    Public Function DbInt(ByVal strSQL As String, ParamArray prm() As Object) As Long
        Dim dtb As DataTable = DbTable(strSQL, prm)
        If dtb.Rows.Count = 0 OrElse IsDBNull(dtb.Rows(0)(0)) Then Return 0
        Return CLng(dtb.Rows(0)(0))
    End Function

    ''' <summary>表の中身を控え、Dispose で元に戻す (テストの前後で DB を同じにする)。</summary>
    Public Class DbGuard
        Implements IDisposable

        Private ReadOnly mlst As New List(Of KeyValuePair(Of String, DataTable))

        Public Sub New(ParamArray strTables() As String)
            For Each strTable As String In strTables
                mlst.Add(New KeyValuePair(Of String, DataTable)(strTable, DbTable("SELECT * FROM " & strTable)))
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Using cnn As New OracleConnection(C_CONNECT)
                cnn.Open()
                For Each kv As KeyValuePair(Of String, DataTable) In mlst
                    Call New OracleCommand("DELETE FROM " & kv.Key, cnn).ExecuteNonQuery()
                    Dim cols As List(Of String) = kv.Value.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToList()
                    Dim strSQL As String = "INSERT INTO " & kv.Key & " (" & String.Join(", ", cols) & ") VALUES (" &
                                           String.Join(", ", cols.Select(Function(c) ":" & c)) & ")"
                    For Each dr As DataRow In kv.Value.Rows
                        Dim cmd As New OracleCommand(strSQL, cnn)
                        cmd.BindByName = True
                        For Each c As String In cols
                            cmd.Parameters.Add(c, dr(c))
                        Next
                        cmd.ExecuteNonQuery()
                    Next
                Next
                cnn.Close()
            End Using
        End Sub
    End Class

    '伝票が書く表
    Public Function GuardSlips() As DbGuard
        Return New DbGuard("SITZ", "SITZM", "TAGTR", "SYOHN", "HACY", "HACYM", "COUNTER")
    End Function

    ''' <summary>仕入先を入れて (離れた時の処理)、伝票番号で Enter を押す。</summary>
    Public Sub StartSlip(ByVal frm As frmH0322MT, ByVal strSiire As String, ByVal strDenp As String)
        frm.txtSiire.Text = strSiire
        CallPrivate(frm, "txtSiire_Validated", frm.txtSiire, EventArgs.Empty)
        frm.txtDenp.Text = strDenp
        CallPrivate(frm, "txtDenp_KeyDown", frm.txtDenp, New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>
    ''' 明細のセルに値を入れて離れる (画面の CellValidating を通す)。受け付けられた時 True。
    ''' </summary>
    Public Function EnterCell(ByVal frm As frmH0322MT, ByVal intRow As Integer, ByVal strCell As String, ByVal strValue As String) As Boolean
        With frm.mrsMeisai
            .CurrentCellPosition = New GrapeCity.Win.MultiRow.CellPosition(intRow, strCell)
            Pump(2)
            Dim e As New GrapeCity.Win.MultiRow.CellValidatingEventArgs(intRow, .CurrentCell.CellIndex, strValue)
            CallPrivate(frm, "mrsMeisai_CellValidating", frm.mrsMeisai, e)
            Return Not e.Cancel
        End With
    End Function

    '明細 1 行 (JAN・数量・タグ)
    Public Sub EnterLine(ByVal frm As frmH0322MT, ByVal intRow As Integer, ByVal strJAN As String, ByVal strKOSU As String)
        Assert.True(EnterCell(frm, intRow, "JAN", strJAN), "JAN " & strJAN)
        Assert.True(EnterCell(frm, intRow, "KOSU", strKOSU), "KOSU " & strJAN)
        Assert.True(EnterCell(frm, intRow, "TAG", "1"), "TAG " & strJAN)
    End Sub

    ''' <summary>画面で伝票を 1 枚登録する (新規モード、F12)。登録した伝票番号を返す。</summary>
    Public Function RegisterSlip(ByVal frm As frmH0322MT, ByVal strDenp As String, ByVal blnPrint As Boolean, ParamArray strLines() As String) As Integer
        frm.chkPrint.Checked = blnPrint
        StartSlip(frm, "1", strDenp)
        Dim intDenp As Integer = CInt(frm.txtDenp.Text)
        For i As Integer = 0 To strLines.Length - 1 Step 2
            EnterLine(frm, i \ 2, strLines(i), strLines(i + 1))
        Next
        PressF(frm, 12)
        Assert.Contains("を新規登録しました", frm.CntFP.mcntFPstrMsg)
        Return intDenp
    End Function

    'ダイアログの中のコントロール
    Public Function FindAll(Of T As Control)(ByVal root As Control) As List(Of T)
        Dim lst As New List(Of T)
        For Each c As Control In root.Controls
            If TypeOf c Is T Then lst.Add(CType(c, T))
            lst.AddRange(FindAll(Of T)(c))
        Next
        Return lst
    End Function

    Public Sub ClickButton(ByVal f As Form, ByVal strText As String)
        FindAll(Of Button)(f).First(Function(b) b.Text = strText).PerformClick()
    End Sub

    ''' <summary>一覧ダイアログで列 strColumn が値 objValue の行を選んで [選択]。行がまだ無い時 False。</summary>
    Public Function PickRow(ByVal f As Form, ByVal strColumn As String, ByVal objValue As Object) As Boolean
        Dim dgv As DataGridView = FindAll(Of DataGridView)(f).First()
        For Each row As DataGridViewRow In dgv.Rows
            Dim drv As DataRowView = TryCast(row.DataBoundItem, DataRowView)
            If drv IsNot Nothing AndAlso drv(strColumn).ToString = objValue.ToString Then
                dgv.CurrentCell = row.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                ClickButton(f, "選択")
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 次に開く (MessageBox 以外の) ダイアログを順に steps で操作する。step は済んだ時 True
    ''' (False はまだ準備中: 次の tick でもう一度)。長く済まない・例外の時はキャンセルで閉じて記録する。
    ''' </summary>
    Public Sub DriveDialogs(ParamArray steps() As Func(Of Form, Boolean))
        Dim q As New Queue(Of Func(Of Form, Boolean))(steps)
        Dim intWait As Integer = 0
        OnDialog = Function(f)
                       If f.GetType().Name.Contains("MessageBox") OrElse q.Count = 0 Then Return False
                       Try
                           If q.Peek()(f) Then
                               q.Dequeue()
                               intWait = 0
                               Return True
                           End If
                           intWait += 1
                           If intWait < 40 Then Return True
                           Seen.Add("not handled:" & f.Text)
                       Catch ex As Exception
                           Seen.Add("dialog error:" & f.Text & ":" & ex.Message)
                       End Try
                       q.Dequeue()
                       intWait = 0
                       f.DialogResult = DialogResult.Cancel
                       Return True
                   End Function
    End Sub

    ''' <summary>パスワード画面に番号を入れて [確定]。</summary>
    Public Sub TypePassword(ByVal f As Form, ByVal strPass As String)
        FindAll(Of TextBox)(f).First().Text = strPass
        ClickButton(f, "確定")
    End Sub

End Module
