' Tests whether a bolt's coordinate-system origin lies strictly closer than a given distance to a
' point.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib
Imports DSCGEOMCOMLib
Imports System.Runtime.CompilerServices
Imports System.Data.Odbc
Imports Astcontrolslib

Partial Public Class UltraRoofAntiSag
    Inherits ASBaseLibrary.RoofAntiSagBase1


    Private Function IsBoltsNearBy(ByVal thisBolt As AstSTEELAUTOMATIONLib.Bolt, ByVal toPoint As Point3d, ByVal nDist As Double)

        ' A missing bolt counts as not nearby instead of raising an error.
        If IsNothing(thisBolt) Then
            IsBoltsNearBy = False

        ElseIf (toPoint.DistanceTo(thisBolt.cs.Origin) < nDist) Then
            ' Strict less-than: a bolt exactly nDist away (50 with nDist 50) returns False.
            IsBoltsNearBy = True
        Else
            IsBoltsNearBy = False
        End If
    End Function

End Class
