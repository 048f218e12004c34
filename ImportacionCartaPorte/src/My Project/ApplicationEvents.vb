Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports Microsoft.VisualBasic.ApplicationServices
Imports ImportacionCartaPorte.Classes

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Without arguments CONFIG is read and the main menu opens. With the launch line
        ''' "USER PASSWORD OPTION [parameter …]" the user logs in, the option runs and the program
        ''' ends without the main menu; a refused login or a failed option shows its message.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
            If e.CommandLine.Count = 0 Then
                CONFIG.Read()
                Return
            End If

            Dim Response = New CLS_MenuExecute().ExecuteOption(Nothing, String.Join(" ", e.CommandLine), Nothing)
            If Not String.IsNullOrEmpty(Response.Description) Then MessageBox.Show(Response.Description)
            e.Cancel = True
        End Sub

    End Class

End Namespace
