Namespace Cylaza.Mediware.CAS.Domain
    ''One billed test of a lab result, as the pages hand it to LabResultBLL
    Public Class LabResultVerifyDTO
        Public Property BmcSlno As String
        Public Property BmcCnt As Integer
        Public Property MultiHospitalCode As String
        Public Property PdCode As String
        Public Property PdCodeSub As String
        Public Property PtNo As String
        Public Property ProDescription As String
        Public Property UserCode As String
        Public Property SmcSlno As String
        Public Property BmDate As Date
        Public Property CancelReason As String
        Public Property SampCollRequired As String
    End Class
End Namespace
