Namespace Cylaza.Mediware.CAS.Core
    Public Class PatientBLL
        ''A patient number as it is stored: trimmed, upper case, and digits alone padded with zeros
        ''to the width of the stored patient numbers
        Public Function PatientNumberConvert(ByVal patientNo As String) As String
            Dim value As String = patientNo.Trim().ToUpper()
            If value.Length > 0 AndAlso value.All(AddressOf Char.IsDigit) Then
                Dim width As Object = GetDataTable("SELECT MAX(LENGTH(pt_no)) FROM patient").Rows(0)(0)
                If Not IsDBNull(width) Then value = value.PadLeft(CInt(width), "0"c)
            End If
            Return value
        End Function
    End Class
End Namespace
