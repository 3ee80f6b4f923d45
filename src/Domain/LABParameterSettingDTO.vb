Namespace Cylaza.Mediware.CAS.Domain
    ''A lab outlet's settings (Y or N)
    Public Class LABParameterSettingDTO
        Public Property ShowCancelReason As String = "N"
        Public Property EnableSrvceNosearch As String = "N"
        Public Property SCRequired As String = "N"
    End Class
End Namespace
