Namespace Cylaza.Mediware.CAS.Domain
    Public Class PatientBLL
        ''' <summary>
        ''' The patient number as typed, in the form REGISTRATION stores it: without surrounding
        ''' spaces and zero-padded on the left to eight characters.
        ''' </summary>
        Public Function PatientNumberConvert(ByVal patientNumber As String) As String
            Return patientNumber.Trim().PadLeft(8, "0"c)
        End Function
    End Class
End Namespace
