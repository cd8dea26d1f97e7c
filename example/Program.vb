Imports System.IO
Imports AstSTEELAUTOMATIONLib

' The example host: it starts a joint as the CAD host does, behind the host's licence check.
Public Module Program
    Public Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: ExampleHost <ProgId> <model file> [--pages]")
            Return 2
        End If
        Try
            If args.Length > 2 AndAlso args(2) = "--pages" Then
                Application.Run(CreateSheet(Start(args(0), args(1))))
            Else
                Run(args(0), args(1), Console.Out)
            End If
        Catch cancelled As ASBaseLibrary.CancelRuleException
            Console.Error.WriteLine("The joint was cancelled: " & cancelled.Message)
            Return 1
        End Try
        Return 0
    End Function

    ' Builds the joint on the model and prints every created object, one a line.
    Public Function Run(progId As String, modelPath As String, output As TextWriter) As Joint
        Dim joint = Start(progId, modelPath)
        For Each created In joint.CreatedObjects
            output.WriteLine(created.ToString())
        Next
        Return joint
    End Function

    ' Creates the joint by its ProgId, answers its picks from the model file, sets the properties the
    ' model names, as an automation client does, and builds it.
    Public Function Start(progId As String, modelPath As String) As Joint
        Dim model = HostModel.Load(modelPath)
        Dim rule = CreateObject(progId)
        Dim joint As New Joint With {.Rule = rule}
        rule.Query(model.CreateUI())
        For Each setting In model.Settings
            CallByName(rule, setting.Key, CallType.Let, setting.Value)
        Next
        rule.CreateObjects()
        Return joint
    End Function

    ' The joint's property sheet: the pages its GetUserPages hands over, in one window.
    Public Function CreateSheet(joint As Joint) As Form
        Dim pages As New RulePageArray
        Dim sheetData As New PropertySheetData
        joint.Rule.GetUserPages(pages, sheetData)
        Dim tabs As New TabControl With {.Dock = DockStyle.Fill}
        For Each page In pages.Pages
            Dim tab As New TabPage(page.Key)
            tab.Controls.Add(page.Value)
            tabs.TabPages.Add(tab)
        Next
        Dim sheet As New Form With {.Text = sheetData.Title, .ClientSize = New Size(640, 480)}
        sheet.Controls.Add(tabs)
        Return sheet
    End Function
End Module
