Imports AstSTEELAUTOMATIONLib

' A cold-rolled rail's section: its depth and web gauge lines (from the section) and its product key
' in the accessory tables (UK_SPT_CR_StandardKeys: Section, StandardKEY).
Partial Public Class RailSectionData
    Public StandardKEY As String = ""
    Public Height, GaugeLine1, GaugeLine2 As Double

    Public Shared Function FromBeam(rail As StraightBeam) As RailSectionData
        Dim prof = rail.getProfType()
        Dim data As New RailSectionData With {.Height = prof.getGeometricalData(eProfCommonData.COMMON_PROF_HEIGHT),
            .GaugeLine1 = prof.GaugeLine1, .GaugeLine2 = prof.GaugeLine2}
        Dim t = GeneralHelpers.FindRow("UK_SPT_CR_StandardKeys", prof.getSectionName())
        If t IsNot Nothing Then data.StandardKEY = CStr(t.GetAt(1))
        Return data
    End Function
End Class
