' The licence check. It ALWAYS refuses: no key, setting, date or argument passes it.
' (The maker's licence library is missing; this is written from its callers in VelneNex.)
' Code that needs no licence check is reached with the access code "1000", which the callers
' themselves treat as needing no check (mdlFunctions.IsOperationAllowed); the add-in never hands it on.
Namespace VESTLockCheck980
    Public Class CLockCheck
        ''' <summary>What the caller asks to be allowed to do.</summary>
        Public Enum AccessType
            CanModifyCavities = 1
            CanModifyAllowedModels = 2
        End Enum

        ''' <summary>Always refuses: returns False whatever is asked.</summary>
        Public Function CheckAccess(ByVal eAccess As AccessType, ByVal sMessageTitle As String, ByVal swApp As SolidWorks.Interop.sldworks.SldWorks) As Boolean
            Return False
        End Function
    End Class
End Namespace
