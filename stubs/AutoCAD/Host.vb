' Stand-in for AutoCAD, not the real thing: the host. It loads each plug-in named on its command line, as
' NETLOAD does, and runs the commands and Lisp functions typed at its "Command: " prompt, in any case.
Namespace Autodesk.AutoCAD.ApplicationServices
	Public Module Host
		Public Sub Main(args As String())
			' Lisp functions are kept under "(" and their name.
			Dim methods As New Dictionary(Of String, (Method As Reflection.MethodInfo, Command As Runtime.CommandMethodAttribute))(StringComparer.OrdinalIgnoreCase)
			Dim plugins As New List(Of Runtime.IExtensionApplication)
			For Each type In args.SelectMany(Function(path) Reflection.Assembly.LoadFrom(path).GetExportedTypes())
				If GetType(Runtime.IExtensionApplication).IsAssignableFrom(type) Then plugins.Add(Activator.CreateInstance(type))
				For Each method In type.GetMethods()
					Dim command As Runtime.CommandMethodAttribute = Attribute.GetCustomAttribute(method, GetType(Runtime.CommandMethodAttribute))
					If command Is Nothing Then Continue For
					Dim prefix = If(TypeOf command Is Runtime.LispFunctionAttribute, "(", "")
					methods(prefix & command.GlobalName) = (method, command)
					methods(prefix & command.LocalizedName) = (method, command)
				Next
			Next
			plugins.ForEach(Sub(plugin) plugin.Initialize())

			' One document: an instance command runs on one instance of its class.
			Dim editor = Application.DocumentManager.MdiActiveDocument.Editor, instances As New Dictionary(Of Type, Object)
			Do
				editor.WriteMessage(vbLf & "Command: ")
				Dim line = Console.ReadLine()
				If line Is Nothing Then Exit Do
				Dim words = Text.RegularExpressions.Regex.Matches(line, """[^""]*""|[^\s()""]+").Select(Function(match) match.Value).ToList()
				If words.Count = 0 Then Continue Do
				Dim isLisp = line.TrimStart().StartsWith("("), found = methods.GetValueOrDefault(If(isLisp, "(", "") & words(0))
				If words(0).ToUpper() = "QUIT" Then
					Exit Do
				ElseIf words(0).ToUpper() = "SELECT" Then
					Dim selection = editor.GetSelection()
					If selection.Status = EditorInput.PromptStatus.OK Then editor.PickFirst = selection.Value
				ElseIf found.Method Is Nothing Then
					editor.WriteMessage($"Unknown command ""{words(0)}"".")
				Else
					Dim arguments As New DatabaseServices.ResultBuffer, type = found.Method.DeclaringType
					arguments.AddRange(words.Skip(1).Select(Function(word) If(IsNumeric(word), CObj(Val(word)), word.Trim(""""c))))
					If Not found.Method.IsStatic AndAlso Not instances.ContainsKey(type) Then instances(type) = Activator.CreateInstance(type)
					editor.UsePickSet = found.Command.Flags.HasFlag(Runtime.CommandFlags.UsePickSet)
					Dim result = found.Method.Invoke(If(found.Method.IsStatic, Nothing, instances(type)), If(isLisp, {arguments}, Nothing))
					If isLisp Then editor.WriteMessage(CStr(result))
					editor.PickFirst = New EditorInput.SelectionSet
				End If
			Loop
			plugins.ForEach(Sub(plugin) plugin.Terminate())
		End Sub
	End Module
End Namespace
