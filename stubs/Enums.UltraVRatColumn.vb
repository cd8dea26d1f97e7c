' Stand-in for the CAD host: the weld enums UltraVRatColumn stores (CInt) as its weld defaults; the
' values are those of eWeldType, eWeldSurface and eWeldSeamExecType.
Namespace AstSTEELAUTOMATIONLib
    Public Enum MemberWeldType
        ftFilletWeld = eWeldType.eFillet
    End Enum

    Public Enum MemberWeldSurfaceShape
        ssUndefined = eWeldSurface.Undefined
    End Enum

    Public Enum MemberWeldPreparation
        psUndefined = eWeldSeamExecType.Undefined
    End Enum
End Namespace
