' Stand-in for System.Data.OleDb: Mono's OleDb throws NotImplementedException from every
' constructor, and no OleDb provider or database can be had here. Only the members that
' Allgemein.vb and class_h_db.vb call; Open always refuses, so nothing reaches a database.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String = ""
        Public ReadOnly Property State As ConnectionState = ConnectionState.Closed

        Public Sub Open()
            Throw New InvalidOperationException("Kein OleDb-Provider verfügbar (" & ConnectionString & ").")
        End Sub

        Public Sub Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String = ""
        Public Property Connection As OleDbConnection
        Public Property CommandTimeout As Integer = 30

        Public Function ExecuteScalar() As Object
            Connection.Open()
            Return Nothing
        End Function

        Public Function ExecuteNonQuery() As Integer
            Connection.Open()
            Return -1
        End Function
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        Public Function FillSchema(dataTable As DataTable, schemaType As SchemaType) As DataTable()
            SelectCommand.Connection.Open()
            Return Nothing
        End Function

        Public Function Fill(dataTable As DataTable) As Integer
            SelectCommand.Connection.Open()
            Return 0
        End Function
    End Class

End Namespace
