Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Filled by GetLabParameter from worklist_required and sc_required.
    ''' </summary>
    Public Class LABParameterSettingDTO
        Public Property WorkListRequired As Char
        Public Property SCRequired As Char
    End Class
End Namespace
