' Stand-in for the CAD host: the parts an existing bolt joins (the apex tie looks for the restraint
' items bolted to its purlin).
Namespace AstSTEELAUTOMATIONLib

    Partial Public Class Bolt
        Public Function GetConnectedObjects() As AstObjectsArr
            Dim r As New AstObjectsArr
            Parts.ForEach(AddressOf r.Add)
            Return r
        End Function
    End Class

End Namespace
