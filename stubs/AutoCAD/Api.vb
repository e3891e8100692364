' Stand-in for AutoCAD, not the real thing: the part of its API that src/ uses. The Editor answers
' on the console; objects are named by whole-number ids, as no drawing is kept.
Namespace Autodesk.AutoCAD.Runtime
	Public Interface IExtensionApplication
		Sub Initialize()
		Sub Terminate()
	End Interface

	Public Enum CommandFlags
		Modal = 1
		UsePickSet = 2
		Session = 4
	End Enum

	Public Class CommandMethodAttribute
		Inherits Attribute
		Public ReadOnly GlobalName, LocalizedName As String, Flags As CommandFlags

		Public Sub New(globalName As String, Optional flags As CommandFlags = CommandFlags.Modal)
			Me.GlobalName = globalName
			LocalizedName = globalName
			Me.Flags = flags
		End Sub

		''' <summary>
		''' groupName is dropped here, whereas AutoCAD's attribute keeps it as GroupName.
		''' </summary>
		Public Sub New(groupName As String, globalName As String, localizedName As String, flags As CommandFlags)
			Me.New(globalName, flags)
			Me.LocalizedName = localizedName
		End Sub
	End Class

	Public Class LispFunctionAttribute
		Inherits CommandMethodAttribute

		Public Sub New(globalName As String, localizedName As String)
			MyBase.New(Nothing, globalName, localizedName, CommandFlags.Modal)
		End Sub
	End Class
End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices
	Public Class Application
		Public Shared ReadOnly DocumentManager As New DocumentCollection
	End Class

	Public Class DocumentCollection
		Public ReadOnly MdiActiveDocument As New Document
	End Class

	Public Class Document
		Public ReadOnly Editor As New EditorInput.Editor
	End Class
End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices
	' What a Lisp call hands in: its arguments.
	Public Class ResultBuffer
		Inherits List(Of Object)
	End Class

	Public Structure ObjectId
		Private ReadOnly Id As Long

		Public Sub New(id As Long)
			Me.Id = id
		End Sub

		Public Overrides Function ToString() As String
			Return $"({Id})"
		End Function
	End Structure
End Namespace

Namespace Autodesk.AutoCAD.Geometry
	Public Structure Point3d
		Private ReadOnly X, Y, Z As Double

		Public Sub New(x As Double, y As Double, z As Double)
			Me.X = x
			Me.Y = y
			Me.Z = z
		End Sub

		Public Function DistanceTo(point As Point3d) As Double
			Return Math.Sqrt((X - point.X) ^ 2 + (Y - point.Y) ^ 2 + (Z - point.Z) ^ 2)
		End Function

		Public Overrides Function ToString() As String
			Return $"({X},{Y},{Z})"
		End Function
	End Structure
End Namespace

Namespace Autodesk.AutoCAD.EditorInput
	Public Enum PromptStatus
		OK
		Cancel
		[Error]
	End Enum

	Public Class PromptOptions
		Public Message As String

		Public Sub New(message As String)
			Me.Message = message
		End Sub
	End Class

	Public Class PromptKeywordOptions
		Inherits PromptOptions
		Public Keywords As New List(Of String), AllowNone, AppendKeywordsToMessage As Boolean

		Public Sub New(message As String)
			MyBase.New(message)
		End Sub
	End Class

	Public Class PromptPointOptions
		Inherits PromptOptions

		Public Sub New(message As String)
			MyBase.New(message)
		End Sub
	End Class

	Public Class PromptDistanceOptions
		Inherits PromptOptions
		Public BasePoint As Geometry.Point3d, UseBasePoint As Boolean

		Public Sub New(message As String)
			MyBase.New(message)
		End Sub
	End Class

	Public Class PromptEntityOptions
		Inherits PromptOptions
		Public AllowObjectOnLockedLayer As Boolean

		Public Sub New(message As String)
			MyBase.New(message)
		End Sub
	End Class

	Public Class PromptResult
		Public Status As PromptStatus, StringResult As String
	End Class

	Public Class PromptPointResult
		Inherits PromptResult
		Public Value As Geometry.Point3d
	End Class

	Public Class PromptDoubleResult
		Inherits PromptResult
		Public Value As Double
	End Class

	Public Class PromptEntityResult
		Inherits PromptResult
		Public ObjectId As DatabaseServices.ObjectId
	End Class

	Public Class PromptSelectionResult
		Inherits PromptResult
		Public Value As SelectionSet
	End Class

	Public Class SelectionSet
		Inherits List(Of DatabaseServices.ObjectId)
	End Class

	Public Class Editor
		' The pickfirst set, which SELECT leaves and the host clears after each command,
		' and whether the running command has UsePickSet.
		Friend PickFirst As New SelectionSet, UsePickSet As Boolean

		Public Sub WriteMessage(message As String)
			Console.Write(message)
		End Sub

		' Writes the prompt and reads one line, which accept takes or not; the end of the input cancels.
		Private Function Read(message As String, accept As Func(Of String, Boolean)) As PromptStatus
			Console.Write(message)
			Dim line = Console.ReadLine()
			Return If(line Is Nothing, PromptStatus.Cancel, If(accept(line), PromptStatus.OK, PromptStatus.Error))
		End Function

		' A word that is no keyword, or a bare Enter, asks again.
		Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
			Dim result As New PromptResult, message = options.Message
			If options.AppendKeywordsToMessage Then message = $"{message.TrimEnd(" "c, ":"c)} [{String.Join("/", options.Keywords)}]: "
			Do
				result.Status = Read(message, Function(line)
					result.StringResult = options.Keywords.Find(Function(keyword) keyword.Equals(line.Trim(), StringComparison.OrdinalIgnoreCase))
					Return result.StringResult IsNot Nothing
				End Function)
			Loop While result.Status = PromptStatus.Error
			Return result
		End Function

		' A point is typed x,y,z.
		Private Shared Function ParsePoint(line As String, ByRef point As Geometry.Point3d) As Boolean
			Dim parts = line.Split(","c), xyz(2) As Double
			If parts.Length <> 3 OrElse Not Enumerable.Range(0, 3).All(Function(i) Double.TryParse(parts(i), xyz(i))) Then Return False
			point = New Geometry.Point3d(xyz(0), xyz(1), xyz(2))
			Return True
		End Function

		Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
			Dim result As New PromptPointResult
			result.Status = Read(options.Message, Function(line) ParsePoint(line, result.Value))
			Return result
		End Function

		' Only the second point is read: the distance is measured from BasePoint.
		Public Function GetDistance(options As PromptDistanceOptions) As PromptDoubleResult
			Dim result As New PromptDoubleResult, second As Geometry.Point3d
			result.Status = Read(options.Message, Function(line) ParsePoint(line, second))
			result.Value = options.BasePoint.DistanceTo(second)
			Return result
		End Function

		''' <summary>
		''' The entity is named by typing its whole-number id rather than picked in a drawing, and
		''' AllowObjectOnLockedLayer has no effect.
		''' </summary>
		Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
			Dim result As New PromptEntityResult, id As Long
			result.Status = Read(options.Message, Function(line) Long.TryParse(line, id))
			result.ObjectId = New DatabaseServices.ObjectId(id)
			Return result
		End Function

		' Never prompts: the pickfirst set, when the running command has UsePickSet.
		Public Function SelectImplied() As PromptSelectionResult
			Return New PromptSelectionResult With {.Value = PickFirst, .Status = If(UsePickSet AndAlso PickFirst.Count > 0, PromptStatus.OK, PromptStatus.Error)}
		End Function

		' Takes the pickfirst set where SelectImplied gives it; else reads a line of ids.
		Public Function GetSelection() As PromptSelectionResult
			Dim result = SelectImplied()
			If result.Status = PromptStatus.OK Then Return result
			result.Value = New SelectionSet
			result.Status = Read("Select objects: ", Function(line)
				Dim words = line.Split(" "c, StringSplitOptions.RemoveEmptyEntries), id As Long
				For Each word In words
					If Long.TryParse(word, id) Then result.Value.Add(New DatabaseServices.ObjectId(id))
				Next
				Return words.Length > 0 AndAlso result.Value.Count = words.Length
			End Function)
			Return result
		End Function
	End Class
End Namespace
