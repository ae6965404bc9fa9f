Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>
    ''' Search criteria for a Retrieve; the page passes it empty.
    ''' </summary>
    Public Class Criteria
    End Class

End Namespace
