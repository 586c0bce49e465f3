Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    Public Class SettingsBLL
        Public Function GetHospitalSettings() As HospitalSettingsDto
            ' Gives a new, empty settings object on each call, without reading the database.
            Return New HospitalSettingsDto
        End Function

        ''' <summary>The April-to-March financial year that holds the date, e.g. 2026-2027.</summary>
        Public Function GetFinancialYear(ByVal day As Date) As String
            ' April to December start a year, while January to March belong to the year before. 15
            ' Feb 2027 gives 2026, so the result is 2026-2027.
            Dim firstYear As Integer = If(day.Month >= 4, day.Year, day.Year - 1)
            Return firstYear & "-" & (firstYear + 1)
        End Function
    End Class
End Namespace
