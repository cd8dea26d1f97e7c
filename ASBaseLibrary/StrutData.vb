Imports AstSTEELAUTOMATIONLib

' Records filled from the AstorRules tables (RoofAntiSagBase1.GetStrutData / GetEavesBraceData) or by the joints.
Partial Public Class Cleat
    ''' <summary>
    ''' Names start as "" so a strut whose table key is not found, and is left as it is, still
    ''' carries empty names rather than Nothing.
    ''' </summary>
    Public ClassName As String = ""
    Public SectionName As String = ""
    ''' <summary>
    ''' For a strut's cleat these come from columns 16 to 19 of its table row, each read through
    ''' Val, so a blank or non-numeric cell gives 0.
    ''' </summary>
    Public Lenght, Offset, Rotation, CSRotation As Double
End Class

Partial Public Class ColdRolledStrut
    Public ClassName As String = ""
    Public SectionName As String = ""
    Public HoleType As String = ""
    Public Offset, EndGap, CSRotation, BoltDiameter, BoltCSRotation, HolesPitch_X, SagBarPositionFac As Double
    ''' <summary>
    ''' Read through Val then CInt, so a cell of 2.6 becomes 3; the columns are 8, 9 and 12.
    ''' </summary>
    Public NumberOfBolts_X, NumberOfBolts_Y, PointRefFactor As Integer
    Public DroppedCleatClassName As String = ""
    Public DroppedCleatSectionName As String = ""
    Public RidgeCleatClassName As String = ""
    Public RidgeCleatSectionName As String = ""
    ''' <summary>
    ''' Made with the strut, so GetStrutData fills data.Cleat without a null check.
    ''' </summary>
    Public Cleat As New Cleat
End Class

Partial Public Class DiagonalBrace
    Public SectionName As String = ""
    Public ClassName As String = ""
    Public DoubleSectionName As String = ""
    Public DoubleClassName As String = ""
    Public OffsetZ, ShortenAtStart, ShortenAtEnd, HolesPitchX, HolesPitchY, SupportOffsetX, SupportOffsetY, BoltsDiameter As Double
    Public Cleat As New Cleat
End Class

' KEY and the EavesBeam* members describe the beam and are set by the caller; the rest comes from the table.
Partial Public Class EavesBrace
    ''' <summary>
    ''' GetEavesBraceData looks this row up when its key argument is "NA".
    ''' </summary>
    Public KEY As String = ""
    Public EavesBeamHeight, EavesBeamThickness, EavesBeamGaugeLines, EavesBeamGaugeLine1, EavesBeamGaugeLine2, EavesBeamGaugeLine3 As Double
    ''' <summary>
    ''' From TieOffset to TopBoltsDiameter these take table columns 1 to 20 in declaration order;
    ''' the names below take columns 21 to 30 the same way.
    ''' </summary>
    Public TieOffset, SetoutDistance, WebBendDistance, WebBoltsDiameter, FlangeBoltsDiameter, FlangeHolePitch As Double
    Public StiffenerBottomGap, StiffenerLength, PackingPlateEndDist As Double
    Public BottomCleatThickness, BottomCleatLength, BottomPointOffset, BottomEndDistance, BottomBoltsDiameter, BottomHolesPitch As Double
    Public TopCleatThickness, TopCleatLength, TopPointOffset, TopEndDistance, TopBoltsDiameter As Double
    Public TieClassName As String = ""
    Public TieSectionName As String = ""
    Public StiffenerClassName As String = ""
    Public StiffenerSectionName As String = ""
    Public PpClassName As String = ""
    Public PpSectionName As String = ""
    Public BottomCleatClassName As String = ""
    Public BottomCleatSectionName As String = ""
    Public TopCleatClassName As String = ""
    Public TopCleatSectoinName As String = ""

    ' The eaves beam's web gauge lines (its section's) and its flange gauge line, mid-flange.
    Friend Sub SetGaugeLines(eavesBeam As StraightBeam)
        Dim prof = eavesBeam.getProfType()
        EavesBeamGaugeLine1 = prof.GaugeLine1
        EavesBeamGaugeLine2 = prof.GaugeLine2
        ' A section 70 wide puts this line at 35.
        EavesBeamGaugeLine3 = prof.getGeometricalData(eProfCommonData.PCD_Width) / 2.0#
    End Sub
End Class
