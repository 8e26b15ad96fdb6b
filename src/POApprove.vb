' One PO's serial number, approving user and remark, as CancelPOApprDisp writes them.
Namespace Cylaza.Sysatro.CAS.Domain
    Public Class POApprove
        Public POC_SLNO As Integer
        Public PO_APPR_USR As String
        Public POC_APPREMARK As String
    End Class
End Namespace
