Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib

Partial Public Class SideAntiSagBase2
    Inherits ASRuleBase

    ' The rail's wall thickness for this manufacturer (UK_SPT_CR_RailThickness: Section, Manufacturer,
    ' Thickness), else the section's own.
    Public Shared Function GetRailThickness(rail As StraightBeam, manufacturer As String) As Double
        Dim t = GeneralHelpers.FindRow("UK_SPT_CR_RailThickness", rail.getProfType().getSectionName(), manufacturer)
        If t Is Nothing Then Return rail.getProfType().getGeometricalData(eProfCommonData.PROF_DATA_THICKNESS)
        Return Val(CStr(t.GetAt(2)))
    End Function

    ' The joint calls these unqualified.
    Protected Shared Function GetRailCleatThickness(bolt As Bolt, pt As Point3d, ByRef found As Boolean, ByRef atPoint As Boolean, ByRef thickness As Double) As Double
        Return VCRAtColumnBase1.GetRailCleatThickness(bolt, pt, found, atPoint, thickness)
    End Function

    Protected Shared Sub EnableBeamAttributes(role As Role)
        RoofAntiSagBase1.EnableBeamAttributes(role)
    End Sub
End Class
