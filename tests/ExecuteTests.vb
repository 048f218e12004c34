Imports ImportacionCartaPorteCore.Classes
Imports LORVAVEX.PROCNASA.GLOBAL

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
        ' On a first run the configuration object does not exist yet: it is read from the folder.
        CONFIG = Nothing
        Dim r = New CLS_BaseExecute().ExecuteOption("1", "NOBODY NOPASS ICAA", TestDatabase.Folder)
        Assert.False(r.OK)
        Assert.Contains("El usuario especificado no existe", r.Description)
    End Sub
End Class
