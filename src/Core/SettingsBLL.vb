Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    Public Class SettingsBLL
        ''' <summary>
        ''' The hospital's name and address, as the print headers show them.
        ''' </summary>
        Public Function GetHospitalSettings() As HospitalSettingsDto
            Dim settings As New HospitalSettingsDto
            ' LIMIT 1 reads only the first settings row. With no row, the object keeps its
            ' empty-string defaults, so headers print blank instead of failing.
            Dim dt As DataTable = DataAccess.GetDataTable("SELECT HSC_NAME, HSC_ADDRESS FROM HOSPITAL_SETTINGS LIMIT 1")
            If dt.Rows.Count > 0 Then
                ' ToString turns a NULL column (DBNull) into an empty string.
                settings.HospitalName = dt.Rows(0)("HSC_NAME").ToString()
                settings.HospitalAddress = dt.Rows(0)("HSC_ADDRESS").ToString()
            End If
            Return settings
        End Function
    End Class
End Namespace
