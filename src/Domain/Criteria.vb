Namespace Cylaza.Mediware.CAS.Domain
    ' Search criteria handed to a Retrieve call; an empty one selects all rows.
    Public Class Criteria
    End Class
End Namespace
