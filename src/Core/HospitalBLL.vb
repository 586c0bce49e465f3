Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>Filter of a retrieval; with nothing set it takes every row.</summary>
    Public Class Criteria
    End Class

    Public Class HospitalBLL
        ''' <summary>
        ''' Reads hospitaldecimal from every row of hospital into a DTO, in the order the database
        ''' returns them. Reader and connection close before the list is returned. GetInt32 throws
        ''' on a null column.
        ''' </summary>
        Public Function Retrieve(ByVal criteria As Criteria) As List(Of HospitalDto)
            Dim hospitals As New List(Of HospitalDto)
            Using connection = Open(), reader = Command(connection, "SELECT hospitaldecimal FROM hospital").ExecuteReader()
                While reader.Read()
                    hospitals.Add(New HospitalDto With {.HospitalDecimal = reader.GetInt32(0)})
                End While
            End Using
            Return hospitals
        End Function
    End Class
End Namespace
