Namespace Cylaza.Mediware.CAS.Domain
    Public Class RegistrationBLL
        ''' <summary>
        ''' How many registrations hold the OP number, as text: "0" for an unknown patient.
        ''' </summary>
        Public Function CheckValidOpNumber(ByVal opNumber As String) As String
            Return GetTable("SELECT COUNT(*) FROM REGISTRATION WHERE OpNumber = @p0", opNumber).Rows(0)(0).ToString()
        End Function
    End Class
End Namespace
