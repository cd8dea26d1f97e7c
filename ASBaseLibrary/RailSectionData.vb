Imports AstSTEELAUTOMATIONLib

' A cold-rolled member's section data: the height of its profile; its standard key and gauge lines
' from UK_SPT_CR_RailSections by section name (a section the table lacks has no key). GaugeLine1/2
' are the web's, from the inner flange; GaugeLine3 an eaves beam's flange gauge line, from its web.
Partial Public Class RailSectionData
    Public StandardKEY As String = ""
    Public Height, GaugeLine1, GaugeLine2, GaugeLine3 As Double

    Public Shared Function FromBeam(beam As StraightBeam) As RailSectionData
        Dim prof = beam.getProfType()
        Dim data As New RailSectionData With {.Height = prof.getGeometricalData(eProfCommonData.eComBeamDepth)}
        Dim t = GeneralHelpers.FindRow("UK_SPT_CR_RailSections", prof.getSectionName())
        If t IsNot Nothing Then
            data.StandardKEY = CStr(t.GetAt(1))
            data.GaugeLine1 = Val(t.GetAt(2))
            data.GaugeLine2 = Val(t.GetAt(3))
            data.GaugeLine3 = Val(t.GetAt(4))
        End If
        Return data
    End Function
End Class
