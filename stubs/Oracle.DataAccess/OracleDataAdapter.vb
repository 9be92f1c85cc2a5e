' ODP.NET (Oracle.DataAccess) の代用品: MySqlConnector 経由で MariaDB へ処理を渡す。
' Fill は MySqlDataAdapter で DataTable に読み込む。
Imports MySqlConnector

Namespace Oracle.DataAccess.Client

    Public Class OracleDataAdapter

        Private ReadOnly mcmdSelect As OracleCommand

        Public Sub New(ByVal cmd As OracleCommand)
            mcmdSelect = cmd
        End Sub

        ''' <summary>
        ''' Rows come through MySqlDataAdapter, so column types follow MySqlConnector's mapping, not
        ''' ODP.NET's.
        ''' </summary>
        Public Function Fill(ByVal dtb As DataTable) As Integer
            Return mcmdSelect.fncRun(Function(cmd)
                                         Using dap As New MySqlDataAdapter(cmd)
                                             Return dap.Fill(dtb)
                                         End Using
                                     End Function)
        End Function

    End Class

End Namespace
