Namespace Cylaza.Mediware.CAS.Domain
    Public Class TypeRHResultEntryDto
        Public Property TRH_SerialNo As String
        Public Property TRH_RHType As String
        Public Property TRH_Remarks As String
        ''' <summary>
        ''' Saved as bgc_done, which GetExistingRHTypeResult joins to labtech.lt_code.
        ''' </summary>
        Public Property TRH_EnteredBy As String
        Public Property TRH_MHCode As String
        Public Property TRH_OutLet As String
        Public Property TRH_EntryDate As DateTime
        Public Property TRH_BillBookNo As String
        Public Property TRH_BillNo As String
        Public Property TRH_User As String
        Public Property TRH_GroupOfTest As String
        Public Property TRH_Test As String
        ''' <summary>
        ''' Stored as boolean in rhtyperesult, but as P/N and Y/N in testresult.
        ''' </summary>
        Public Property TRH_ProvisionalResult As Boolean
        Public Property TRH_HideResult As Boolean
        Public Property ReturnStatus As String
        Public Property ReturnRemark As String
    End Class
End Namespace
