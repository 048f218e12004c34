Imports ImportacionCartaPorteCore.Classes

Namespace Classes

	''' <summary>
	''' The program's launch line "USER PASSWORD OPTION [parameter …]": CLS_BaseExecute reads CONFIG
	''' and logs the user in, then the option runs as a menu option.
	''' </summary>
	Public Class CLS_MenuExecute
		Inherits CLS_BaseExecute

		Protected Overrides ReadOnly Property ProductName As String
			Get
				Return My.Resources.ProgramName
			End Get
		End Property

		''' <summary>The option runs with its parameters (a UUID, "[ProjectId=N]") as a menu option.</summary>
		Protected Overrides Sub MenuOptions(OptionKey As String)
			Dim MenuOption As New CLS_MenuOption(OptionKey & " " & String.Join(" ", ParameterList))
			MenuOption.PerformOption()
		End Sub

	End Class

End Namespace
