'Error codes the server puts in CRServerError.ErrorCode (0 where a handler names none).
Public Enum PelreToErrors As Short
    CR_SendAppDomains = 1
End Enum
