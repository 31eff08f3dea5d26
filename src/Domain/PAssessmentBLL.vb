Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>The patient assessment rules; the tickets screen only creates one.</summary>
    Public Class PAssessmentBLL
    End Class

End Namespace
