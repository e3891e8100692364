' Each test types lines at the stand-in's prompt, with the plug-in loaded, and checks what is written.
Public Class CommandTests
	''' <summary>
	''' Input ends after the last line, so the host's next ReadLine gives Nothing and Main returns.
	''' </summary>
	Private Shared Function Run(ParamArray lines As String()) As String
		Console.SetIn(New IO.StringReader(String.Join(vbLf, lines)))
		Dim output As New IO.StringWriter
		Console.SetOut(output)
		Autodesk.AutoCAD.ApplicationServices.Host.Main({IO.Path.Combine(AppContext.BaseDirectory, "wbDemoCODEwbDemoCODE.dll")})
		Return output.ToString()
	End Function

	<Fact>
	Public Sub CommandsRunByGlobalOrLocalizedName()
		Dim output = Run("MyCommandLocal", "mysessioncmd", "NoSuch")
		' Each prompt starts with vbLf: there are three prompts for the lines typed and a fourth
		' before the input ends.
		Assert.Equal("|Command: |Command: |Command: Unknown command ""NoSuch"".|Command: ", output.Replace(vbLf, "|"))
	End Sub

	<Fact>
	Public Sub MyPickFirstPromptsUnlessObjectsAreSelected()
		Assert.Contains("Command: Select objects: ", Run("MyPickFirst", "7"))
		' Split gives one piece more than there are prompts, so 2 means only SELECT asked;
		' MyPickFirst took the set it left.
		Assert.Equal(2, Run("SELECT", "1 2", "MyPickFirst").Split("Select objects: ").Length)
	End Sub

	<Fact>
	Public Sub LispFunctionReturnsOne()
		' 5 arrives as a Double, and the returned 1 is followed by the next prompt's vbLf.
		Assert.Contains("Command: 1" & vbLf, Run("(MyLispFunction 5 ""a"")"))
	End Sub

	<Fact>
	Public Sub KeywordsAskAgainUntilAKeywordIsTyped()
		Dim output = Run("demoKeywords", "purple", "green")
		' 3 pieces means it asked twice: purple is refused, and green matches Green ignoring case.
		Assert.Equal(3, output.Split("Enter your color choice [Red/Green/Blue]: ").Length)
		Assert.Contains("Your color = Green", output)
		Assert.Contains("Problem getting the color", Run("demoKeywords"))
	End Sub

	<Fact>
	Public Sub DistanceIsMeasuredFromTheFirstPoint()
		Dim output = Run("demoDistance", "1,2,3", "4,6,3")
		Assert.Contains("X,Y,Z of first point = (1,2,3)", output)
		' From (1,2,3) to (4,6,3): sqrt(3² + 4² + 0²) = 5.
		Assert.Contains("Distance between points = 5", output)
		Assert.Contains("Problem getting first point", Run("demoDistance", ""))
	End Sub

	<Fact>
	Public Sub GetEntityGivesTheTypedId()
		Assert.Contains("ObjectId of entity is: (42)", Run("demoGetEntity", "42"))
		Assert.Contains("Entity not selected", Run("demoGetEntity", ""))
	End Sub

	<Fact>
	Public Sub PickfirstCountsTheSelectionOfTheCommandBefore()
		Assert.Contains("Pickfirst selection: 3", Run("SELECT", "1 2 3", "demoPickfirst"))
		' The host empties the pickfirst set after each command, so MyCommand, run in between,
		' leaves demoPickfirst nothing.
		Assert.Contains("Pickfirst selection: 0", Run("SELECT", "1 2 3", "MyCommand", "demoPickfirst"))
	End Sub
End Class
