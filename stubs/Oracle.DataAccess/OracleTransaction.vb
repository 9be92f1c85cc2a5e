' ODP.NET (Oracle.DataAccess) の代用品: MySqlConnector 経由で MariaDB へ処理を渡す。
' MySqlTransaction を包み、終了時に接続の「実行中トランザクション」を外す。
Imports MySqlConnector

Namespace Oracle.DataAccess.Client

    Public Class OracleTransaction

        Friend ReadOnly mcnnOra As OracleConnection
        Friend ReadOnly mtrnMy As MySqlTransaction

        Friend Sub New(ByVal cnn As OracleConnection, ByVal trn As MySqlTransaction)
            mcnnOra = cnn
            mtrnMy = trn
        End Sub

        Public Sub Commit()
            Try
                mtrnMy.Commit()
            Finally
                subDetach()
            End Try
        End Sub

        Public Sub Rollback()
            Try
                mtrnMy.Rollback()
            Finally
                subDetach()
            End Try
        End Sub

        Private Sub subDetach()
            If mcnnOra.mtrnCurrent Is Me Then mcnnOra.mtrnCurrent = Nothing
        End Sub

    End Class

End Namespace
