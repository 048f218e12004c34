Imports ImportacionCartaPorteCore.Classes

''' <summary>The option runner's argument, configuration and login rules (CLS_BaseExecute).</summary>
Public Class ExecuteTests
    Public Sub New()
        TestDatabase.Ensure()
    End Sub

    <Fact>
    Public Sub RunWithoutOptionFails()
        Dim r = New CLS_BaseExecute().ExecuteOption("1", "ADMIN ADMIN", TestDatabase.Folder)
        Assert.False(r.OK)
        Assert.Contains("No se recibió la opción a ejecutar.", r.Description)
    End Sub

    <Fact>
    Public Sub UnknownUserIsRefused()
        Dim r = New CLS_BaseExecute().ExecuteOption("1", "NOBODY NOPASS ICAA", TestDatabase.Folder)
        Assert.False(r.OK)
        Assert.Contains("El usuario especificado no existe", r.Description)
    End Sub
End Class
