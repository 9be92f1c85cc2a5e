' 共通DBクラス (clsCommDB.dll)
' 共通設定 (INI\共通設定.xml) の読み書き、DB接続 (mcnnMate)、ログ出力、システム日付と仕入伝票番号の採番。
Imports System.Text
Imports System.Xml.Serialization
Imports Oracle.DataAccess.Client

Namespace clsCommDB

    ''' <summary>
    ''' New loads the settings file and creates the connection, and psb共通終了 writes the settings
    ''' back. The log and counter methods rely on both having been set up.
    ''' </summary>
    Public Class mclsCommDB

        ''' <summary>共通設定 (INI\共通設定.xml にシリアライズされる)</summary>
        Public Class clsXml初期設定
            ''' <summary>
            ''' XmlSerializer maps each public field to an XML element of the same name, so renaming
            ''' a field loses the stored value on the next load.
            ''' </summary>
            Public XmlKaisya As String = ""                 '会社
            Public XmlTenpo As String = ""                  '店舗
            Public XmlKoteiTenpo As String = ""             '固定店舗 (99999 = 固定なし)
            Public XmlTanmatu As String = ""                '端末
            Public Xml担当者 As String = ""
            Public Xml担当Level As String = ""
            Public Xml変更Pass As String = ""
            Public Xml削除Pass As String = ""
            Public Xml実行chk As String = ""                '1 = 実行前に確認する
            Public Xml合計検証 As String = ""
            Public XmlCSV_WRITE_PATHLast As String = ""
            Public XmlConnectString As String = ""
        End Class

        ''' <summary>
        ''' The connection is created in New but not opened there. It has to be open before
        ''' pfcGetSysdate or pfcGetSirtzSEQ_999 run commands or start a transaction on it.
        ''' </summary>
        Public mcnnMate As OracleConnection
        Public Xml初期設定 As clsXml初期設定
        Public gintSYS_TYPE As Integer = 0
        Public MultipleTax As Integer = 1                   '1 = 複数税率
        ''' <summary>
        ''' When True, errors are only written to the log and no dialog is shown.
        ''' </summary>
        Public mblnMsgBox禁止 As Boolean = False
        Public mintSysdate As Integer                       'システム日付 (yyyyMMdd)
        Public mintSirtzSEQ_999 As Integer                  '仕入伝票番号

        ''' <summary>
        ''' This is the folder of the assembly holding this class, so INI and LOG are found beside
        ''' the DLL rather than in the working directory.
        ''' </summary>
        Private ReadOnly mstrDllPath As String = Path.GetDirectoryName(GetType(mclsCommDB).Assembly.Location)

        Public Sub New()
            ' A missing or unreadable settings file makes the constructor throw. Using closes the
            ' file in any case.
            Using fs As New FileStream(fncXmlPath(), FileMode.Open, FileAccess.Read)
                Xml初期設定 = CType(New XmlSerializer(GetType(clsXml初期設定)).Deserialize(fs), clsXml初期設定)
            End Using
            mcnnMate = New OracleConnection(Xml初期設定.XmlConnectString)
        End Sub

        ''' <summary>共通設定を XML に書き戻す</summary>
        Public Sub psb共通終了()
            ' False overwrites the whole file, and UTF8Encoding(False) writes it without a byte
            ' order mark.
            Using sw As New StreamWriter(fncXmlPath(), False, New UTF8Encoding(False))
                Call New XmlSerializer(GetType(clsXml初期設定)).Serialize(sw, Xml初期設定)
            End Using
        End Sub

        Public Sub psbログ出力(ByVal strMsg As String)
            Dim strDir As String = Path.Combine(mstrDllPath, "LOG")
            Dim objAsm As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
            ' Each program gets its own log, named after its entry assembly. When there is no
            ' entry assembly, entries go to clsCommDB.log.
            Dim strFile As String = If(objAsm Is Nothing, "clsCommDB", objAsm.GetName().Name) & ".log"

            ' Creating the folder does nothing when it already exists. The file is opened and
            ' closed for every line.
            Directory.CreateDirectory(strDir)
            File.AppendAllText(Path.Combine(strDir, strFile),
                               Now.ToString("yyyy/MM/dd HH:mm:ss") & " 端末:" & Xml初期設定.XmlTanmatu & " 担当:" & Xml初期設定.Xml担当者 & " " & strMsg & vbCrLf,
                               Encoding.UTF8)
        End Sub

        ''' <summary>エラーをログに出力する（MessageBox 禁止でなければ画面にも表示する）</summary>
        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strSQL As String, ByVal objErr As Object)
            Dim strMsg As String = "ERR " & strPGMID
            ' An exception contributes only its Message, another object its ToString, and Nothing
            ' adds nothing.
            If TypeOf objErr Is Exception Then
                strMsg &= " " & CType(objErr, Exception).Message
            ElseIf objErr IsNot Nothing Then
                strMsg &= " " & objErr.ToString
            End If
            psbログ出力(strMsg & " SQL=" & strSQL)

            ' The dialog shows the message without the SQL text, which goes only to the log.
            If mblnMsgBox禁止 = False Then
                MessageBox.Show("データベース処理でエラーが発生しました。" & vbNewLine & strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Sub

        ''' <summary>DB のシステム日付を mintSysdate (yyyyMMdd) に取り出す</summary>
        Public Function pfcGetSysdate() As Boolean
            Dim strSQL As String = "SELECT CURRENT_DATE FROM DUAL"     'Oracle と MariaDB の両方で使える書き方
            Try
                Using cmd As New OracleCommand(strSQL, mcnnMate)
                    ' The database date is turned into an eight-digit yyyyMMdd integer.
                    mintSysdate = CInt(CDate(cmd.ExecuteScalar()).ToString("yyyyMMdd"))
                End Using
                Return True
            Catch ex As Exception
                psbログ出力ERR("clsCommDB", strSQL, ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' COUNTER の 'SIRTZ_DENP' を 1 進めて次の仕入伝票番号を mintSirtzSEQ_999 に取り出す（999999 の次は 1）。
        ''' 失敗したときは 0。
        ''' </summary>
        Public Function pfcGetSirtzSEQ_999() As Boolean
            Dim strSQL As String = ""
            ' The transaction is begun before Try, so a failure to begin it reaches the caller as
            ' an exception instead of a False result.
            Dim trn As OracleTransaction = mcnnMate.BeginTransaction()
            Try
                Using cmd As New OracleCommand("", mcnnMate)
                    cmd.Transaction = trn
                    ' Parameters are bound by name, and both stay on the command for all three
                    ' statements below.
                    cmd.BindByName = True
                    cmd.Parameters.Add("KAISYA", Xml初期設定.XmlKaisya)
                    cmd.Parameters.Add("CNTKEY", "SIRTZ_DENP")

                    ' Example: CNTNO 41 becomes 42, and 999999 becomes 1. The updated row stays
                    ' locked until the commit or rollback.
                    strSQL = "UPDATE COUNTER SET CNTNO = CASE WHEN CNTNO >= 999999 THEN 1 ELSE CNTNO + 1 END" &
                             " WHERE KAISYA = :KAISYA AND CNTKEY = :CNTKEY"
                    cmd.CommandText = strSQL
                    ' When the company has no row yet, it is created with 1, which is then the
                    ' first number handed out.
                    If cmd.ExecuteNonQuery() = 0 Then
                        strSQL = "INSERT INTO COUNTER (KAISYA, CNTKEY, CNTNO) VALUES (:KAISYA, :CNTKEY, 1)"
                        cmd.CommandText = strSQL
                        cmd.ExecuteNonQuery()
                    End If

                    ' This read runs inside the same transaction, so it returns the value just
                    ' written.
                    strSQL = "SELECT CNTNO FROM COUNTER WHERE KAISYA = :KAISYA AND CNTKEY = :CNTKEY"
                    cmd.CommandText = strSQL
                    mintSirtzSEQ_999 = CInt(cmd.ExecuteScalar())
                End Using
                trn.Commit()
                Return True
            Catch ex As Exception
                ' The rollback undoes the increment, so a failed call does not use up a number.
                trn.Rollback()
                mintSirtzSEQ_999 = 0
                psbログ出力ERR("clsCommDB", strSQL, ex)
                Return False
            End Try
        End Function

        Private Function fncXmlPath() As String
            Return Path.Combine(mstrDllPath, "INI", "共通設定.xml")
        End Function

    End Class

End Namespace
