Imports ImportacionCartaPorte.Classes

''' <summary>The program's launch line "USER PASSWORD OPTION [parameter …]" (CLS_MenuExecute).</summary>
Public Class StartTests
    Public Sub New()
        TestDatabase.Ensure()
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefusedBeforeAnyOption()
        Dim r = New CLS_MenuExecute().ExecuteOption(Nothing, "ADMIN WRONG ICAL", Nothing)
        Assert.False(r.OK)
        Assert.Equal("VerifyParameters: Login: El usuario especificado no existe, favor de verificar los datos.", r.Description)
    End Sub
End Class
