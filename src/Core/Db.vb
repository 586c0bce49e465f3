Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>Connections and commands on the pharmacy database that Web.config names; values go in as @p0, @p1, ...</summary>
    Friend Module Db
        ''' <summary>
        ''' Returns the connection already open, so the caller owns it and must dispose it, as
        ''' Scalar and the BLL methods do through Using.
        ''' </summary>
        Function Open() As NpgsqlConnection
            Dim connection As New NpgsqlConnection(WebConfigurationManager.ConnectionStrings("PharmacyDb").ConnectionString)
            connection.Open()
            Return connection
        End Function

        Function Command(ByVal connection As NpgsqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, values(i))
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' Runs on its own connection, which closes on return, and gives the first column of the
        ''' first row; ExecuteScalar yields Nothing when there is no row.
        ''' </summary>
        Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
            Using connection = Open()
                Return Command(connection, sql, values).ExecuteScalar()
            End Using
        End Function
    End Module
End Namespace
