' ODP.NET (Oracle.DataAccess) の代用品: MySqlConnector 経由で MariaDB へ処理を渡す。
' DB のエラー (MySqlException) はこの例外に包み直して投げる。
Namespace Oracle.DataAccess.Client

    Public Class OracleException
        Inherits Exception

        Friend Sub New(ByVal strMsg As String, Optional ByVal objInner As Exception = Nothing)
            MyBase.New(strMsg, objInner)
        End Sub

    End Class

End Namespace
