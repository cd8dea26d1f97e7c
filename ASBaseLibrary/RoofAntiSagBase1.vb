Imports AstSTEELAUTOMATIONLib

Partial Public Class RoofAntiSagBase1
    Inherits ASRuleBase

    ' Gives a part role the standard beam (cover) attributes, all 0; the joint sets the ones it needs.
    Public Shared Sub EnableBeamAttributes(role As Role)
        For Each c In {eAttributeCodes.eAC_SteelCover_Steel_CC, eAttributeCodes.eAC_SteelCover_CC, eAttributeCodes.eAC_SteelCover_Steel_H,
                       eAttributeCodes.eAC_SteelCover_Plate_Thickness, eAttributeCodes.eAC_SteelCover_H, eAttributeCodes.eAC_SteelCover_Size}
            role.Attribute(c) = 0
        Next
    End Sub

    ' Gives a bolt role the standard bolt attributes, all 0 (plain holes, not a fin-plate fixing).
    Public Shared Sub EnableBoltAttributes(role As Role)
        role.Attribute(eAttributeCodes.at_Bolt_CSK) = 0
        role.Attribute(eAttributeCodes.STRoof_Bolt_Part_of_Fin_Plate_Fixing) = 0
    End Sub

    ' Fills data from the strut table row of key (UK_SPT_CR_Accessories_Struts); an unknown key leaves it as it is.
    Public Shared Sub GetStrutData(key As String, data As ColdRolledStrut)
        Dim t = GeneralHelpers.FindRow("UK_SPT_CR_Accessories_Struts", key)
        If t Is Nothing Then Return
        Dim s = Function(c As Integer) CStr(t.GetAt(c))
        Dim d = Function(c As Integer) Val(s(c))
        data.ClassName = s(1) : data.SectionName = s(2) : data.Offset = d(3) : data.EndGap = d(4) : data.CSRotation = d(5)
        data.BoltDiameter = d(6) : data.BoltCSRotation = d(7) : data.NumberOfBolts_X = CInt(d(8)) : data.NumberOfBolts_Y = CInt(d(9))
        data.HolesPitch_X = d(10) : data.SagBarPositionFac = d(11) : data.PointRefFactor = CInt(d(12)) : data.HoleType = s(13)
        data.Cleat.ClassName = s(14) : data.Cleat.SectionName = s(15) : data.Cleat.Lenght = d(16)
        data.Cleat.Offset = d(17) : data.Cleat.Rotation = d(18) : data.Cleat.CSRotation = d(19)
        data.DroppedCleatClassName = s(20) : data.DroppedCleatSectionName = s(21)
        data.RidgeCleatClassName = s(22) : data.RidgeCleatSectionName = s(23)
    End Sub

    ' Fills the eaves-brace sizes from UK_SPT_CR_Accessories_EavesBrace, row key (or data.KEY when key is "NA");
    ' the eaves beam's own sizes (KEY, EavesBeam*) are the caller's.
    Public Shared Sub GetEavesBraceData(ByRef data As EavesBrace, key As String)
        Dim t = GeneralHelpers.FindRow("UK_SPT_CR_Accessories_EavesBrace", If(key = "NA", data.KEY, key))
        If t Is Nothing Then Return
        Dim s = Function(c As Integer) CStr(t.GetAt(c))
        Dim d = Function(c As Integer) Val(s(c))
        With data
            .TieOffset = d(1) : .SetoutDistance = d(2) : .WebBendDistance = d(3) : .WebBoltsDiameter = d(4)
            .FlangeBoltsDiameter = d(5) : .FlangeHolePitch = d(6) : .StiffenerBottomGap = d(7) : .StiffenerLength = d(8)
            .PackingPlateEndDist = d(9) : .BottomCleatThickness = d(10) : .BottomCleatLength = d(11) : .BottomPointOffset = d(12)
            .BottomEndDistance = d(13) : .BottomBoltsDiameter = d(14) : .BottomHolesPitch = d(15) : .TopCleatThickness = d(16)
            .TopCleatLength = d(17) : .TopPointOffset = d(18) : .TopEndDistance = d(19) : .TopBoltsDiameter = d(20)
            .TieClassName = s(21) : .TieSectionName = s(22) : .StiffenerClassName = s(23) : .StiffenerSectionName = s(24)
            .PpClassName = s(25) : .PpSectionName = s(26) : .BottomCleatClassName = s(27) : .BottomCleatSectionName = s(28)
            .TopCleatClassName = s(29) : .TopCleatSectoinName = s(30)
        End With
    End Sub
End Class
