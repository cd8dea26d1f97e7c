' Builds the model objects for a side-rail anti-sag joint. The base class creates its objects
' first, then bolt, packing plate and weld roles are set up and the per-rail arrays are sized
' before the side-rail objects are created. The eaves brace cleats and ResultObjects are then
' gathered into one array, which becomes the joint's created-object list before its data is saved.
Imports System.Runtime.InteropServices
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

Partial Public Class UltraSideRailAntiSag
    Inherits SideAntiSagBase2

    Public Overrides Sub CreateObjects()
        Try
            MyBase.CreateObjects()

            m_EavesBraceCleats = ThisJoint.CreateObjectsArray

            PRIRORACreateAllRoles()

            ' ReDim bounds are inclusive, so with 4 rails the first index runs 0 to 4.
            ReDim m_BottomCleats(NumberOfRails, 3)
            ReDim m_TopCleats(NumberOfRails, 3)
            ReDim m_TSEndBolts(NumberOfRails, 3)

            ' The second bound is NumberOfRails - 1, so with 4 rails it runs 0 to 3, one fewer
            ' than the cleat arrays.
            ReDim m_StrutFixingBolts(10, NumberOfRails - 1)

            IsPCRdrawn = False

            PRIRORACreateSideRailObjects()

            SideRailStrutTypeOld = SideRailStrutType

            Dim createdByPRIRORA As AstObjectsArr = ThisJoint.CreateObjectsArray

            ' Cleats are added before ResultObjects, so the joint's created-object list keeps that
            ' order.
            For Each obj As IAstObject In m_EavesBraceCleats
                createdByPRIRORA.Add(obj)
            Next obj
            For Each obj As IAstObject In ResultObjects
                createdByPRIRORA.Add(obj)
            Next obj
            ThisJoint.CreatedObjects = createdByPRIRORA
            ThisJoint.SaveData(Me)

            'update the table
            Dialogs.UpdateDisplays()

        Catch ex As COMException
            ' COM errors are shown and rethrown unchanged.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ApplicationTitle)
            Throw
        Catch ex As Exception
            ' Any other error is shown, then replaced by CancelRuleException.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ApplicationTitle)
            Throw New CancelRuleException
        End Try
    End Sub

    Private Sub PRIRORACreateAllRoles()

        m_BoltsRole = ConstructionHelpers.ConstructRole(BoltsModelRoleName & "#1", eClassType.ASTBOLT, False)
        RoofAntiSagBase1.EnableBoltAttributes(m_BoltsRole)

        m_TSBoltsRole = ConstructionHelpers.ConstructRole(BoltsModelRoleName & "#7", eClassType.ASTBOLT, False)
        RoofAntiSagBase1.EnableBoltAttributes(m_TSBoltsRole)

        m_CSKBoltRole = ConstructionHelpers.ConstructRole(BoltsModelRoleName & "#8", eClassType.ASTBOLT, False)
        RoofAntiSagBase1.EnableBoltAttributes(m_CSKBoltRole)
        ' Only the countersunk bolt role has its CSK attribute set to 0.
        m_CSKBoltRole.Attribute(eAttributeCodes.at_Bolt_CSK) = 0

        m_PackingPlateRole = ConstructionHelpers.ConstructRole("Plate#14", eClassType.ASTSTRAIGHTBEAM, False)
        RoofAntiSagBase1.EnableBeamAttributes(m_PackingPlateRole)

        m_WeldsRole = ConstructionHelpers.ConstructRole("Weld#15", eClassType.ASTFILLETWELD, False)
        m_WeldsRole.Attribute(eAttributeCodes.at_Weld_BF) = 1
        m_WeldsRole.Attribute(eAttributeCodes.at_Weld_Height) = 1
        m_WeldsRole.Attribute(eAttributeCodes.at_Weld_Length) = 1

    End Sub

End Class
