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

	End Class

End Namespace
