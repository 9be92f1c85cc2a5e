Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テスト用: 画面 frmH0322MT を専用の STA スレッドで Load・Shown を通して開き、操作を実行する。
''' 表示中に開いたダイアログ (MessageBox など) はタイマーが閉じ、その題名と文言を記録する。
''' </summary>
Public Module ScreenHost

    '次に開くダイアログへの応答 (先頭から順に使い、尽きたら Yes)
    Public Answers As New Queue(Of DialogResult)
    '閉じたダイアログの文言
    Public Seen As New List(Of String)
    'ダイアログを閉じる前に呼ぶ処理 (テストがダイアログを操作する時)
    Public OnDialog As Func(Of Form, Boolean)

    ''' <summary>
    ''' Set only after every copy has succeeded, so a PrepareFolders call that throws is retried in
    ''' full the next time it is called.
    ''' </summary>
    Private mblnPrepared As Boolean

    'テスト実行では Application.StartupPath がテストホストのフォルダ、clsCommDB.dll がシャドウコピーのフォルダになる。
    '製品はそこから INI・Label・clsCommDB.dll を読むので、初回 (画面の起動か設定の控え) に出力フォルダから写す
    Private Declare Function XOpenDisplay Lib "libX11" (ByVal display As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11" (ByVal display As IntPtr) As Integer

    Public Sub PrepareFolders()
        If mblnPrepared Then Exit Sub
        'X サーバーが接続を受け付けるまで待つ (WinForms の初期化は一度失敗すると同じプロセスでは戻らない)
        For i As Integer = 1 To 100
            Dim ptrDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)
            If ptrDisplay <> IntPtr.Zero Then
                XCloseDisplay(ptrDisplay)
                Exit For
            End If
            Thread.Sleep(100)
        Next
        ' BaseDirectory ends with "/", and each target is trimmed the same way, so a target equal
        ' to the output folder compares equal and is skipped.
        Dim strBin As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        Dim strDllDir As String = IO.Path.GetDirectoryName(GetType(clsCommDB.mclsCommDB).Assembly.Location)
        For Each strTo As String In {Application.StartupPath, strDllDir}
            If IO.Path.GetFullPath(strTo).TrimEnd("/"c) = strBin Then Continue For
            For Each strDir As String In {"INI", "Label"}
                IO.Directory.CreateDirectory(IO.Path.Combine(strTo, strDir))
                For Each strFile As String In IO.Directory.GetFiles(IO.Path.Combine(strBin, strDir))
                    ' Overwrite is True, so files left by an earlier run are replaced.
                    IO.File.Copy(strFile, IO.Path.Combine(strTo, strDir, IO.Path.GetFileName(strFile)), True)
                Next
            Next
            ' The DLL is not copied into its own folder; it goes only to Application.StartupPath.
            If strTo <> strDllDir Then IO.File.Copy(IO.Path.Combine(strBin, "clsCommDB.dll"), IO.Path.Combine(strTo, "clsCommDB.dll"), True)
        Next
        mblnPrepared = True
    End Sub

    ''' <summary>
    ''' Runs body on a new STA thread, because the form and its message loop must live on that
    ''' thread; any exception is held in errTest and rethrown here after Join.
    ''' </summary>
    Public Sub RunScreen(ByVal body As Action(Of frmH0322MT))
        Dim errTest As Exception = Nothing
        PrepareFolders()
        ' Cleared first so the error message lists only the dialogs closed during this run.
        Seen.Clear()
        Dim th As New Thread(
            Sub()
                Dim frm As frmH0322MT = Nothing
                ' A WinForms timer ticks only while this thread processes messages (in Pump or a
                ' modal dialog's own loop), so CloseDialogs can close a MessageBox that blocks
                ' body.
                Dim tmr As New System.Windows.Forms.Timer With {.Interval = 150}
                Try
                    frm = New frmH0322MT
                    AddHandler tmr.Tick, Sub() CloseDialogs(frm)
                    tmr.Start()
                    frm.Show()
                    ' Lets Load and Shown finish before body touches the form.
                    Pump()
                    body(frm)
                Catch ex As Exception
                    errTest = ex
                Finally
                    If frm IsNot Nothing AndAlso Not frm.IsDisposed Then frm.Close()
                    Pump()
                    tmr.Stop()
                    ' Answers and OnDialog are shared module state, so they are reset here so that
                    ' the next test starts with no leftover replies.
                    Answers.Clear()
                    OnDialog = Nothing
                End Try
            End Sub)
        th.SetApartmentState(ApartmentState.STA)
        th.Start()
        th.Join()
        If errTest IsNot Nothing Then Throw New Exception(errTest.Message & " DISPLAY=" & Environment.GetEnvironmentVariable("DISPLAY") & " XAUTHORITY=" & Environment.GetEnvironmentVariable("XAUTHORITY") & " / dialogs: " & String.Join(" | ", Seen), errTest)
    End Sub

    ''' <summary>
    ''' With the default of 5, this processes pending messages five times with 10 ms pauses, about
    ''' 50 ms in all.
    ''' </summary>
    Public Sub Pump(Optional ByVal intCount As Integer = 5)
        For i As Integer = 1 To intCount
            Application.DoEvents()
            Thread.Sleep(10)
        Next
    End Sub

    Private Sub CloseDialogs(ByVal frmMain As Form)
        ' ToList takes a snapshot, because closing a dialog changes OpenForms while the loop runs.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f Is frmMain OrElse Not f.Visible OrElse Not f.Modal Then Continue For
            ' When OnDialog returns True, the dialog stays open and unrecorded, and it is offered
            ' again on the next tick.
            If OnDialog IsNot Nothing AndAlso OnDialog(f) Then Continue For
            Seen.Add(f.Text & ":" & DialogText(f))
            ' Setting DialogResult closes a modal form; for example, with Answers holding {No},
            ' the first dialog gets No and the second gets Yes.
            f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.Yes)
        Next
    End Sub

    'MessageBox の本文 (Mono の MessageBoxForm が持つ文字列フィールド)
    Private Function DialogText(ByVal f As Form) As String
        ' Returns the first non-public String field whose name contains "text" (case-sensitive),
        ' or "" when there is none.
        For Each fi As FieldInfo In f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
            If fi.FieldType Is GetType(String) AndAlso fi.Name.Contains("text") Then Return CStr(fi.GetValue(f))
        Next
        Return ""
    End Function

    '画面の Private なメソッドを呼ぶ
    Public Function CallPrivate(ByVal obj As Object, ByVal strName As String, ParamArray args() As Object) As Object
        ' Picks the first method matching both name and argument count, so overloads with equal
        ' counts are not told apart; First throws when nothing matches.
        Dim mi As MethodInfo = obj.GetType().GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).
            First(Function(m) m.Name = strName AndAlso m.GetParameters().Length = args.Length)
        Dim ret As Object = mi.Invoke(obj, args)
        ' Processes the UI messages the call raised before the caller checks the result.
        Pump()
        Return ret
    End Function

    Public Function GetPrivate(ByVal obj As Object, ByVal strName As String) As Object
        ' GetField gives Nothing for an unknown name, so GetValue then fails with
        ' NullReferenceException.
        Return obj.GetType().GetField(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(obj)
    End Function

    'F キーの押下 (フォームの KeyDown と同じくパネルの振り分けを通す。使えないキーは何もしない)
    Public Sub PressF(ByVal frm As frmH0322MT, ByVal intKey As Integer)
        frm.CntFP.cntFkey_Down_Chk(intKey)
        Pump()
    End Sub

End Module
