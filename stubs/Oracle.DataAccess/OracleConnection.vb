' ODP.NET (Oracle.DataAccess) の代用品: MySqlConnector 経由で MariaDB へ処理を渡す。
' Oracle 形式の接続文字列 (User Id=…;Password=…;Data Source=host:port/database) を MySqlConnector 形式に変換する。
Imports MySqlConnector

Namespace Oracle.DataAccess.Client

    Public Class OracleConnection

        Friend ReadOnly mcnnMy As New MySqlConnection
        Friend mtrnCurrent As OracleTransaction     '実行中のトランザクション（コマンドに自動で付ける）

        Public Sub New(ByVal strConnect As String)
            mcnnMy.ConnectionString = fncConvConnect(If(strConnect, ""))
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return mcnnMy.State
            End Get
        End Property

        Public Sub Open()
            mcnnMy.Open()
        End Sub

        Public Sub Close()
            mtrnCurrent = Nothing
            mcnnMy.Close()
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            mtrnCurrent = New OracleTransaction(Me, mcnnMy.BeginTransaction())
            Return mtrnCurrent
        End Function

        ''' <summary>Oracle 形式の接続文字列を MySqlConnector の接続文字列に変換する</summary>
        Private Shared Function fncConvConnect(ByVal strOra As String) As String
            Dim objCsb As New MySqlConnectionStringBuilder
            Dim strKey As String, strVal As String
            Dim intPos As Integer

            For Each strItem As String In strOra.Split(";"c)
                intPos = strItem.IndexOf("="c)
                If intPos < 0 Then Continue For
                strKey = strItem.Substring(0, intPos).Trim.Replace(" ", "").ToUpperInvariant
                strVal = strItem.Substring(intPos + 1).Trim
                ' Only User Id, Password and Data Source are used, and Data Source is split only
                ' at "/" and ":"; any other key is dropped, while ODP.NET also accepts further
                ' keys and TNS aliases or descriptors here.
                Select Case strKey
                    Case "USERID"
                        objCsb.UserID = strVal
                    Case "PASSWORD"
                        objCsb.Password = strVal
                    Case "DATASOURCE"
                        ' host[:port][/database]
                        intPos = strVal.IndexOf("/"c)
                        If intPos >= 0 Then
                            objCsb.Database = strVal.Substring(intPos + 1)
                            strVal = strVal.Substring(0, intPos)
                        End If
                        intPos = strVal.IndexOf(":"c)
                        If intPos >= 0 Then
                            objCsb.Port = CUInt(strVal.Substring(intPos + 1))
                            strVal = strVal.Substring(0, intPos)
                        End If
                        objCsb.Server = strVal
                End Select
            Next
            objCsb.CharacterSet = "utf8mb4"
            objCsb.SslMode = MySqlSslMode.None          'ローカル接続のため暗号化しない（Mono の TLS を避ける）
            Return objCsb.ConnectionString
        End Function

    End Class

End Namespace
