Imports System.Reflection
Imports GrapeCity.Win.MultiRow
Imports Oracle.DataAccess.Client

''' <summary>テスト用の補助: DB の確認と控え、伝票の開始、明細セルの入力、ダイアログの操作。</summary>
Public Module Helpers

    '接続文字列は製品の共通設定 (出力フォルダの INI\共通設定.xml) から読む
    Private ReadOnly mstrConnect As String = CommonSettings(AppDomain.CurrentDomain.BaseDirectory).DocumentElement("XmlConnectString").InnerText

    'strDir\INI\共通設定.xml (画面が読むのは clsCommDB.dll の横のもの)
    Private Function CommonSettingsFile(Optional strDir As String = Nothing) As String
        ' With strDir = Nothing the folder is the one holding the clsCommDB assembly, which is the
        ' copy that SetCommonSetting rewrites and KeepSettings saves and restores.
        Return Path.Combine(If(strDir, Path.GetDirectoryName(GetType(clsCommDB.mclsCommDB).Assembly.Location)), "INI", "共通設定.xml")
    End Function

    ''' <summary>
    ''' Loads the file from disk on every call, so each reader sees the latest saved contents; a
    ''' missing file makes Load throw.
    ''' </summary>
    Private Function CommonSettings(strDir As String) As Xml.XmlDocument
        Dim xd As New Xml.XmlDocument
        xd.Load(CommonSettingsFile(strDir))
        Return xd
    End Function

    '画面が読む共通設定の項目を書き換える (次の起動が読む。KeepSettings の中で使う)
    Public Sub SetCommonSetting(strItem As String, strValue As String)
        ' DocumentElement(strItem) takes the first child element with that name, so an unknown
        ' item gives Nothing and the assignment throws. The file written here is the same default
        ' path KeepSettings copies, so wrapping the call in KeepSettings undoes the change.
        Dim xd As Xml.XmlDocument = CommonSettings(Nothing)
        xd.DocumentElement(strItem).InnerText = strValue
        xd.Save(CommonSettingsFile())
        ' Cleared after every write of the settings file, as KeepSettings.Dispose also does, so
        ' the shared object is not kept across a settings change.
        gobjCommDB = Nothing
    End Sub

    '検証用の接続で、名前・値の組を結び付けた命令を fnc に渡す
    Private Function fncDb(Of T)(strSQL As String, prm() As Object, fnc As Func(Of OracleCommand, T)) As T
        ' Each call opens its own connection and closes it in Finally, even when fnc throws. fnc
        ' therefore has to finish its reading (a filled DataTable, a row count) before it returns.
        Dim cnn As New OracleConnection(mstrConnect)
        Try
            cnn.Open()
            Dim cmd As New OracleCommand(strSQL, cnn) With {.BindByName = True}
            ' prm alternates name and value, so an odd length runs past the end. For example,
            ' ("SEQ", 5) binds one parameter :SEQ = 5, and because of BindByName only the names
            ' have to match the SQL, not the order.
            For i As Integer = 0 To prm.Length - 1 Step 2
                cmd.Parameters.Add(CStr(prm(i)), prm(i + 1))
            Next
            Return fnc(cmd)
        Finally
            cnn.Close()
        End Try
    End Function

    Public Function DbTable(strSQL As String, ParamArray prm() As Object) As DataTable
        Return fncDb(strSQL, prm, Function(cmd)
                                      Dim dtb As New DataTable
                                      ' The adapter reads every row and column of the result into
                                      ' the new table while the connection is still open.
                                      Call New OracleDataAdapter(cmd).Fill(dtb)
                                      Return dtb
                                  End Function)
    End Function

    Public Sub DbExec(strSQL As String, ParamArray prm() As Object)
        ' The affected-row count that ExecuteNonQuery returns is discarded.
        fncDb(strSQL, prm, Function(cmd) cmd.ExecuteNonQuery())
    End Sub

    Public Function DbInt(strSQL As String, ParamArray prm() As Object) As Long
        ' An Object() passed to a ParamArray is passed as the array itself, so the name/value
        ' pairs reach fncDb unchanged.
        Dim dtb As DataTable = DbTable(strSQL, prm)
        ' Takes the first column of the first row. No rows and a NULL both give 0, so they cannot
        ' be told from a real 0, and a non-numeric value throws in CLng.
        Return If(dtb.Rows.Count = 0 OrElse IsDBNull(dtb.Rows(0)(0)), 0, CLng(dtb.Rows(0)(0)))
    End Function

    '結果の行を "列:列 列:列" にする (数は小数なし)
    Public Function DbRows(strSQL As String, ParamArray prm() As Object) As String
        ' Rows are joined by one space and columns by ":". For example, rows (1, 4901234500013, 2)
        ' and (2, 4901234500051, 1) give "1:4901234500013:2 2:4901234500051:1". Decimals are
        ' formatted with "0", so 9700.00 prints as 9700 and a fraction is rounded. A NULL prints
        ' as an empty field, and an empty result gives "".
        Return String.Join(" ", DbTable(strSQL, prm).Rows.Cast(Of DataRow).Select(
            Function(r) String.Join(":", r.ItemArray.Select(Function(o) If(TypeOf o Is Decimal, CDec(o).ToString("0"), o.ToString)))))
    End Function

    '伝票が書く表とシステム設定を控え、Dispose で元に戻す
    Public Class GuardSlips
        Implements IDisposable

        ''' <summary>
        ''' Table name mapped to a full copy of that table, taken when the object is constructed.
        ''' </summary>
        Private ReadOnly mdic As New Dictionary(Of String, DataTable)

        Public Sub New()
            ' SELECT * with no WHERE copies every row of each listed table, for all companies and
            ' stores.
            For Each strTable As String In {"SITZ", "SITZM", "TAGTR", "SYOHN", "HACY", "HACYM", "COUNTER", "SYSTM"}
                mdic(strTable) = DbTable("SELECT * FROM " & strTable)
            Next
        End Sub

        ''' <summary>
        ''' Empties each table and re-inserts its saved rows. Rows added by the test disappear and
        ''' rows it changed or deleted come back. All statements share one connection, so an error
        ''' part way leaves the tables processed so far restored and the rest as the test left them.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dim cnn As New OracleConnection(mstrConnect)
            Try
                cnn.Open()
                For Each kv As KeyValuePair(Of String, DataTable) In mdic
                    Call New OracleCommand("DELETE FROM " & kv.Key, cnn).ExecuteNonQuery()
                    Dim cols As String() = kv.Value.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray()
                    ' Parameter names equal the column names; columns (A, B) give "INSERT INTO T
                    ' (A,B) VALUES (:A,:B)". Saved NULLs are bound as DBNull.
                    Dim strSQL As String = "INSERT INTO " & kv.Key & " (" & String.Join(",", cols) & ") VALUES (:" & String.Join(",:", cols) & ")"
                    For Each dr As DataRow In kv.Value.Rows
                        Dim cmd As New OracleCommand(strSQL, cnn) With {.BindByName = True}
                        For Each c As String In cols
                            cmd.Parameters.Add(c, dr(c))
                        Next
                        cmd.ExecuteNonQuery()
                    Next
                Next
            Finally
                cnn.Close()
            End Try
        End Sub
    End Class

    '共通設定・画面設定の XML を控え、Dispose で戻す (次の起動は戻した設定を読む)
    Public Class KeepSettings
        Implements IDisposable

        ''' <summary>
        ''' File path mapped to the file's exact bytes, so restoring reproduces encoding and layout
        ''' byte for byte.
        ''' </summary>
        Private ReadOnly mdic As New Dictionary(Of String, Byte())

        Public Sub New()
            ' PrepareFolders runs before any file is read; a file that is still absent makes
            ' ReadAllBytes throw.
            PrepareFolders()
            For Each strFile As String In {CommonSettingsFile(), Path.Combine(Application.StartupPath, "INI", "H0322MT_仕入入力.xml")}
                mdic(strFile) = File.ReadAllBytes(strFile)
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each kv As KeyValuePair(Of String, Byte()) In mdic
                ' Overwrites whatever the test saved into the common and screen settings files.
                File.WriteAllBytes(kv.Key, kv.Value)
            Next
            gobjCommDB = Nothing
        End Sub
    End Class

    '仕入先を入れて離れ、伝票番号で Enter
    Public Sub StartSlip(frm As frmH0322MT, strSiire As String, strDenp As String)
        frm.txtSiire.Text = strSiire
        ' OnValidated is called instead of moving focus away, so the supplier is handled before
        ' the slip number's Enter.
        CallPrivate(frm.txtSiire, "OnValidated", EventArgs.Empty)
        EnterDenp(frm, strDenp)
    End Sub

    Public Sub EnterDenp(frm As frmH0322MT, strDenp As String)
        frm.txtDenp.Text = strDenp
        PressKey(frm.txtDenp, Keys.Enter)
    End Sub

    Public Sub EnterOrder(frm As frmH0322MT, strDenp As String)
        frm.txtH_Denp.Text = strDenp
        PressKey(frm.txtH_Denp, Keys.Enter)
    End Sub

    '入力ボックスのキー (ボックス自身の OnKeyDown から画面の KeyDown へ)
    Public Sub PressKey(ctl As Control, key As Keys)
        ' Only the key-down path runs; no KeyPress or KeyUp follows.
        CallPrivate(ctl, "OnKeyDown", New KeyEventArgs(key))
    End Sub

    'グリッドのキー (ProcessCmdKey: F2 編集開始、Enter 次のセル、Esc 編集取消)
    Public Sub GridKey(frm As frmH0322MT, key As Keys)
        ' ProcessCmdKey is non-public on GcMultiRow, so it is found by reflection and invoked on
        ' the grid with an empty Message and the key. Pump(2) runs after every grid key, so
        ' callers such as EnterCell check the grid's state only after that.
        GetType(GcMultiRow).GetMethod("ProcessCmdKey", BindingFlags.Instance Or BindingFlags.NonPublic).
            Invoke(frm.mrsMeisai, New Object() {New Message(), key})
        Pump(2)
    End Sub

    '明細のセルへ移り F2 で編集を始めて文字を入れる。編集コントロールを返す
    Public Function EditCell(frm As frmH0322MT, intRow As Integer, strCell As String, strValue As String) As Control
        Dim ctl As Control = Nothing
        ' The handler only records the editing control that F2 shows. It is attached just around
        ' the F2 so that later edits elsewhere cannot overwrite ctl.
        Dim h As EventHandler(Of EditingControlShowingEventArgs) = Sub(s, e) ctl = e.Control
        frm.mrsMeisai.CurrentCellPosition = New CellPosition(intRow, strCell)
        ' Fails when the grid did not move to the requested cell, by comparing texts such as
        ' "0JAN".
        Assert.Equal(intRow & strCell, frm.mrsMeisai.CurrentRow.Index & frm.mrsMeisai.CurrentCell.Name)
        AddHandler frm.mrsMeisai.EditingControlShowing, h
        GridKey(frm, Keys.F2)
        RemoveHandler frm.mrsMeisai.EditingControlShowing, h
        ' ctl stays Nothing when F2 opens no editor (for example on a cell that cannot be edited),
        ' and the message names the cell.
        Assert.True(ctl IsNot Nothing, "編集できない " & strCell)
        ' The text is only placed in the editor; nothing is committed until a later Enter.
        ctl.Text = strValue
        Return ctl
    End Function

    '値を入れて Enter (グリッドが CellValidating を画面へ)。受け付けられた (編集が閉じた) 時 True
    Public Function EnterCell(frm As frmH0322MT, intRow As Integer, strCell As String, strValue As String) As Boolean
        Dim ctl As Control = EditCell(frm, intRow, strCell, strValue)
        GridKey(frm, Keys.Enter)
        ' A refused value leaves the editor shown, so the editor's visibility tells whether Enter
        ' was accepted. Callers press Escape after a False result.
        Return Not ctl.Visible
    End Function

    '編集中のセルで Home (一覧の呼出し)
    Public Sub HomeInCell(frm As frmH0322MT, intRow As Integer, strCell As String, strValue As String)
        ' Home goes to the editing control's own OnKeyDown, not through the grid's ProcessCmdKey
        ' as GridKey keys do.
        CallPrivate(EditCell(frm, intRow, strCell, strValue), "OnKeyDown", New KeyEventArgs(Keys.Home))
    End Sub

    '取消チェック (スペース → CellContentClick)
    Public Sub ToggleDelete(frm As frmH0322MT, intRow As Integer)
        frm.mrsMeisai.CurrentCellPosition = New CellPosition(intRow, "chkDelete")
        ' Each call flips the check, so calling it twice on a row restores that row.
        CallPrivate(frm.mrsMeisai, "OnKeyPress", New KeyPressEventArgs(" "c))
    End Sub

    '明細 1 行 (JAN・数量・タグ 1)
    Public Sub EnterLine(frm As frmH0322MT, intRow As Integer, strJAN As String, strKOSU As String)
        ' The JAN is used as the failure message for all three cells, to show which line failed.
        Assert.True(EnterCell(frm, intRow, "JAN", strJAN), strJAN)
        Assert.True(EnterCell(frm, intRow, "KOSU", strKOSU), strJAN)
        Assert.True(EnterCell(frm, intRow, "TAG", "1"), strJAN)
    End Sub

    '仕入先 1 の伝票を新規で登録する (JAN, 数量, JAN, 数量, …)
    Public Sub RegisterSlip(frm As frmH0322MT, strDenp As String, blnPrint As Boolean, ParamArray strLines() As String)
        frm.chkPrint.Checked = blnPrint
        StartSlip(frm, "1", strDenp)
        ' Values come in pairs, and i \ 2 gives the row: i = 0 → row 0, i = 2 → row 1. An odd
        ' count runs past the end.
        For i As Integer = 0 To strLines.Length - 1 Step 2
            EnterLine(frm, i \ 2, strLines(i), strLines(i + 1))
        Next
        PressF(frm, 12)
        Assert.Contains("を新規登録しました", frm.CntFP.mcntFPstrMsg)
    End Sub

    Public Function FindAll(Of T As Control)(root As Control) As List(Of T)
        Dim lst As New List(Of T)
        ' Depth-first, with each parent before its children. root itself is never included.
        For Each c As Control In root.Controls
            If TypeOf c Is T Then lst.Add(CType(c, T))
            lst.AddRange(FindAll(Of T)(c))
        Next
        Return lst
    End Function

    Public Sub ClickButton(f As Form, strText As String)
        ' Needs an exact text match; First throws when no button has that text.
        FindAll(Of Button)(f).First(Function(b) b.Text = strText).PerformClick()
    End Sub

    '一覧ダイアログで列 strColumn が objValue の行を選んで [選択]。行がまだ無い時 False
    Public Function PickRow(f As Form, strColumn As String, objValue As Object) As Boolean
        Dim dgv As DataGridView = FindAll(Of DataGridView)(f).First()
        For Each row As DataGridViewRow In dgv.Rows
            ' Compares by text, so a Long or Integer argument matches whatever numeric type the
            ' bound column holds when both print the same. The rows must be bound through a
            ' DataView.
            If CType(row.DataBoundItem, DataRowView)(strColumn).ToString = objValue.ToString Then
                ' A cell that is not visible cannot become the current cell, so the first visible
                ' cell of the row is used.
                dgv.CurrentCell = row.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                ClickButton(f, "選択")
                Return True
            End If
        Next
        ' False tells DriveDialogs to try the same step again on a later call.
        Return False
    End Function

    'パスワード画面に番号を入れて [確定]
    Public Function TypePassword(f As Form, strPass As String) As Boolean
        FindAll(Of TextBox)(f).First().Text = strPass
        ClickButton(f, "確定")
        ' Always True, so this step is used up after one call.
        Return True
    End Function

    '次に開くダイアログ (MessageBox 以外) を順に steps で操作する (step: 済んだら True、まだなら False)。
    '済まない・例外の時はキャンセルで閉じ、Seen に "dialog:" で残す
    Public Sub DriveDialogs(ParamArray steps() As Func(Of Form, Boolean))
        Dim q As New Queue(Of Func(Of Form, Boolean))(steps)
        Dim intWait As Integer = 0
        ' Replaces any earlier OnDialog handler. Message boxes and calls made after the queue is
        ' empty get False. Every other call returns True.
        OnDialog = Function(f)
                       If f.GetType().Name.Contains("MessageBox") OrElse q.Count = 0 Then Return False
                       Try
                           ' A step that finishes is removed and resets the wait count, so the
                           ' next step applies to the next dialog.
                           If q.Peek()(f) Then q.Dequeue() : intWait = 0 : Return True
                           intWait += 1
                           ' After 40 consecutive False results from the same step (intWait
                           ' reaching 40), the dialog is given up on.
                           If intWait < 40 Then Return True
                           Seen.Add("dialog: not handled " & f.Text)
                       Catch ex As Exception
                           Seen.Add("dialog: " & f.Text & " " & ex.Message)
                       End Try
                       ' Giving up also removes the step, so the remaining steps still line up
                       ' with the dialogs that follow. The "dialog:" entries in Seen are what
                       ' tests check to detect this.
                       q.Dequeue()
                       intWait = 0
                       f.DialogResult = DialogResult.Cancel
                       Return True
                   End Function
    End Sub

End Module
