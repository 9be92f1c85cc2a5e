' ODP.NET (Oracle.DataAccess) の代用品: MySqlConnector 経由で MariaDB へ処理を渡す。
' MySqlDataReader の結果を読み取って保持し、Oracle の DataReader と同じ形で返す。
Imports MySqlConnector

Namespace Oracle.DataAccess.Client

    Public Class OracleDataReader

        Private ReadOnly mdicOrdinal As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly mlstRows As New List(Of Object())
        Private mintRow As Integer = -1
        Private mblnClosed As Boolean = False

        ''' <summary>
        ''' Unlike ODP.NET, which fetches rows as Read is called, the whole result is copied into
        ''' memory here when the reader is built.
        ''' </summary>
        Friend Sub New(ByVal rdr As MySqlDataReader)
            For I As Integer = 0 To rdr.FieldCount - 1
                If Not mdicOrdinal.ContainsKey(rdr.GetName(I)) Then mdicOrdinal.Add(rdr.GetName(I), I)
            Next
            Do While rdr.Read()
                Dim objRow(rdr.FieldCount - 1) As Object
                rdr.GetValues(objRow)
                mlstRows.Add(objRow)
            Loop
        End Sub

        Public Function Read() As Boolean
            If mblnClosed Then Throw New InvalidOperationException("DataReader は閉じられています。")
            If mintRow < mlstRows.Count Then mintRow += 1
            Return mintRow < mlstRows.Count
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Dim intCol As Integer
                If Not mdicOrdinal.TryGetValue(name, intCol) Then Throw New IndexOutOfRangeException(name)
                If mblnClosed OrElse mintRow < 0 OrElse mintRow >= mlstRows.Count Then
                    Throw New InvalidOperationException("現在の行がありません。")
                End If
                Return mlstRows(mintRow)(intCol)
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean
            Get
                Return mblnClosed
            End Get
        End Property

        Public Sub Close()
            mblnClosed = True
            mlstRows.Clear()
        End Sub

    End Class

End Namespace
