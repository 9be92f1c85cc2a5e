' ODP.NET (Oracle.DataAccess) の代用品: MySqlConnector 経由で MariaDB へ処理を渡す。
' CommandText の :NAME を MySqlConnector の @パラメータに置き換えて実行する（引用符の中の : はそのまま）。
Imports System.Text
Imports MySqlConnector

Namespace Oracle.DataAccess.Client

    Public Class OracleParameter
        Friend mstrName As String
        Friend mobjValue As Object
    End Class

    Public Class OracleParameterCollection
        Friend ReadOnly mlstParam As New List(Of OracleParameter)

        Public Function Add(ByVal name As String, ByVal value As Object) As OracleParameter
            Dim objPrm As New OracleParameter
            objPrm.mstrName = If(name, "").TrimStart(":"c)
            objPrm.mobjValue = If(value, DBNull.Value)
            mlstParam.Add(objPrm)
            Return objPrm
        End Function

        Public Sub Clear()
            mlstParam.Clear()
        End Sub
    End Class

    Public Class OracleCommand
        Implements IDisposable

        Public Property CommandText As String = ""
        Public Property Connection As OracleConnection
        Public Property Transaction As OracleTransaction
        ''' <summary>
        ''' BindByName is never read: each :NAME is always matched to Parameters by name, ignoring
        ''' case, whereas ODP.NET binds by position while BindByName is False.
        ''' </summary>
        Public Property BindByName As Boolean = False
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal sql As String, ByVal cnn As OracleConnection)
            CommandText = sql
            Connection = cnn
        End Sub

        Public Function ExecuteReader() As OracleDataReader
            ' 結果は読み込んで保持する（Oracle と同じく同じ接続で他のコマンドを並行して使えるように）
            Return fncRun(Function(cmd)
                              ' Every row is copied into the returned reader before this Using
                              ' closes the MySqlDataReader, whereas an ODP.NET reader fetches rows
                              ' from the server as Read advances.
                              Using rdr As MySqlDataReader = cmd.ExecuteReader()
                                  Return New OracleDataReader(rdr)
                              End Using
                          End Function)
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return fncRun(Function(cmd) cmd.ExecuteNonQuery())
        End Function

        Public Function ExecuteScalar() As Object
            Return fncRun(Function(cmd) cmd.ExecuteScalar())
        End Function

        ''' <summary>MySqlCommand を作って fnc を実行する。</summary>
        Friend Function fncRun(Of T)(ByVal fnc As Func(Of MySqlCommand, T)) As T
            Using cmd As MySqlCommand = fncMakeCmd()
                Return fnc(cmd)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Parameters.Clear()
        End Sub

        ''' <summary>
        ''' MySqlCommand を作る。:NAME は @P0, @P1 … に置き換え、Parameters の値を名前で結び付ける。
        ''' 接続に実行中のトランザクションがあれば付ける。
        ''' </summary>
        Private Function fncMakeCmd() As MySqlCommand
            Dim cnn As OracleConnection = If(Connection, If(Transaction Is Nothing, Nothing, Transaction.mcnnOra))
            If cnn Is Nothing Then Throw New InvalidOperationException("接続が設定されていません。")

            Dim cmd As New MySqlCommand With {.Connection = cnn.mcnnMy}
            If cnn.mtrnCurrent IsNot Nothing Then cmd.Transaction = cnn.mtrnCurrent.mtrnMy

            Dim strSQL As String = If(CommandText, "")
            Dim sbSQL As New StringBuilder
            Dim dicName As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim chrQuote As Char = Nothing
            Dim intPos As Integer = 0
            Dim intEnd As Integer
            Dim strName As String, strMyParam As String = ""
            Dim objPrm As OracleParameter

            Do While intPos < strSQL.Length
                Dim chr As Char = strSQL(intPos)
                If chrQuote <> Nothing Then
                    If chr = chrQuote Then chrQuote = Nothing
                ElseIf chr = "'"c OrElse chr = """"c Then
                    chrQuote = chr
                ElseIf chr = ":"c AndAlso intPos + 1 < strSQL.Length AndAlso fncIsNameChar(strSQL(intPos + 1)) Then
                    intEnd = intPos + 1
                    Do While intEnd < strSQL.Length AndAlso fncIsNameChar(strSQL(intEnd))
                        intEnd += 1
                    Loop
                    strName = strSQL.Substring(intPos + 1, intEnd - intPos - 1)
                    If Not dicName.TryGetValue(strName, strMyParam) Then
                        objPrm = Parameters.mlstParam.Find(Function(p) String.Equals(p.mstrName, strName, StringComparison.OrdinalIgnoreCase))
                        ' This is an InvalidOperationException carrying the ORA-01008 text, not
                        ' the OracleException that ODP.NET raises for an unbound variable.
                        If objPrm Is Nothing Then Throw New InvalidOperationException("ORA-01008: not all variables bound (:" & strName & ")")
                        strMyParam = "@P" & dicName.Count.ToString
                        dicName.Add(strName, strMyParam)
                        cmd.Parameters.AddWithValue(strMyParam, objPrm.mobjValue)
                    End If
                    sbSQL.Append(strMyParam)
                    intPos = intEnd
                    Continue Do
                End If
                sbSQL.Append(chr)
                intPos += 1
            Loop

            cmd.CommandText = sbSQL.ToString
            Return cmd
        End Function

        Private Shared Function fncIsNameChar(ByVal chr As Char) As Boolean
            Return Char.IsLetterOrDigit(chr) OrElse chr = "_"c OrElse chr = "$"c OrElse chr = "#"c
        End Function

    End Class

End Namespace
