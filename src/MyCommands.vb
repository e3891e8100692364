Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Public Class MyCommands

    ' The CommandMethod attribute can be applied to any public  member 
    ' function of any public class.
    ' The function should take no arguments and return nothing.
    ' If the method is an intance member then the enclosing class is 
    ' intantiated for each document. If the member is a static member then
    ' the enclosing class is NOT intantiated.
    '
    ' NOTE: CommandMethod has overloads where you can provide helpid and
    ' context menu.

    ' Modal Command with localized name
    <CommandMethod("MyGroup", "MyCommand", "MyCommandLocal", CommandFlags.Modal)> _
    Public Sub MyCommand() ' This method can have any name

    End Sub

    ' Modal Command with pickfirst selection
    <CommandMethod("MyGroup", "MyPickFirst", "MyPickFirstLocal", CommandFlags.Modal Or CommandFlags.UsePickSet)> _
    Public Sub MyPickFirst() ' This method can have any name
        ' With UsePickSet, GetSelection takes the objects already selected before the command
        ' started; otherwise it prompts the user.
        Dim selRes As PromptSelectionResult = _
            Application.DocumentManager.MdiActiveDocument.Editor.GetSelection()

        If selRes.Status = PromptStatus.OK Then
            Return
        End If
    End Sub ' MyPickFirst

    ' Application Session Command with localized name
    <CommandMethod("MyGroup", "MySessionCmd", "MySessionCmdLocal", CommandFlags.Modal Or CommandFlags.Session)> _
    Public Sub MySessionCmd() ' This method can have any name

    End Sub

    ' LispFunction is similar to CommandMethod but it creates a lisp 
    ' callable function. Many return types are supported not just string
    ' or integer.
    <LispFunction("MyLispFunction", "MyLispFunctionLocal")> _
    Public Function MyLispFunction(args As ResultBuffer) As Object ' This method can have any name

        ' Always returns 1 to the Lisp caller, whatever arguments are passed.
        Return 1
    End Function

        <CommandMethod("demoKeywords")> _
        Public Sub keywordDemo()
            ' Each command acts on the editor of whichever document is active when it runs.
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ' The prompt text is set below; AppendKeywordsToMessage adds the keyword list to it,
            ' and AllowNone False rejects a bare Enter.
            Dim pko As New PromptKeywordOptions("")
            pko.Message = vbLf & "Enter your color choice: "
            pko.Keywords.Add("Red")
            pko.Keywords.Add("Green")
            pko.Keywords.Add("Blue")
            pko.AllowNone = False
            pko.AppendKeywordsToMessage = True
            Dim pkr As PromptResult = ed.GetKeywords(pko)

            ' On success StringResult holds the matched keyword.
            If pkr.Status = PromptStatus.OK Then
                ed.WriteMessage("Your color = " + pkr.StringResult)
            Else
                ed.WriteMessage("Problem getting the color")
            End If
        End Sub
        <CommandMethod("demoDistance")> _
        Public Sub distanceDemo()
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Dim ppo As New PromptPointOptions(ControlChars.CrLf + "Pick a point:")
            Dim ppr As PromptPointResult = ed.GetPoint(ppo)

            If ppr.Status = PromptStatus.OK Then
                Dim firstPt As Point3d = ppr.Value
                ed.WriteMessage(ControlChars.CrLf & "X,Y,Z of first point = " + firstPt.ToString())
                Dim pdo As New PromptDistanceOptions(ControlChars.CrLf + "Pick second point:")
                ' UseBasePoint must be True for BasePoint to apply; the user then picks only the
                ' second point, and the distance is measured from firstPt.
                pdo.BasePoint = firstPt
                pdo.UseBasePoint = True
                ' The result Value is the distance as a Double, not a point.
                Dim pdr As PromptDoubleResult = ed.GetDistance(pdo)

				If pdr.Status = PromptStatus.OK Then
					ed.WriteMessage(ControlChars.CrLf & "Distance between points = " + pdr.Value.ToString())
				Else
					ed.WriteMessage(ControlChars.CrLf & "Problem getting second point for distance ")
				End If
			Else
				ed.WriteMessage("Problem getting first point ")
			End If
		End Sub
		<CommandMethod("demoGetEntity")> _
		Public Sub getEntityDemo()
			Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
			Dim peo As New PromptEntityOptions("Pick an entity")
			' Without this, entities on locked layers are rejected when picked.
			peo.AllowObjectOnLockedLayer = True
			Dim per As PromptEntityResult = ed.GetEntity(peo)

			If per.Status = PromptStatus.OK Then
				ed.WriteMessage(ControlChars.CrLf & "ObjectId of entity is: " + per.ObjectId.ToString())
			Else
				ed.WriteMessage(ControlChars.CrLf & "Entity not selected")
			End If
		End Sub

		' Demonstrate use of Pickfirst selection
		<CommandMethod("demoPickfirst", CommandFlags.UsePickSet)> _
		Public Sub DemoPickfirstSelection()
			' Get the current document editor
			Dim acDocEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor

			' Get the PickFirst selection set
			Dim acSSPrompt As PromptSelectionResult = acDocEd.SelectImplied()

			' If the prompt status is OK, objects are selected
			If acSSPrompt.Status = PromptStatus.OK Then
				' SelectImplied does not prompt, so with nothing preselected the status is not OK
				' and the count 0 is reported instead.
				Dim acSSet As SelectionSet = acSSPrompt.Value

				acDocEd.WriteMessage("Number of objects in Pickfirst selection: " & acSSet.Count.ToString())
			Else
				acDocEd.WriteMessage("Number of objects in Pickfirst selection: 0")
			End If
		End Sub
	End Class
