Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Diet booking cancellation. The insurance home page only creates it; none of its members
    ''' is called from here.
    ''' </summary>
    Public Class DietBookCancelBLL
    End Class
End Namespace
