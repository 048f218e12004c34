Namespace DataLayer

    ''' <summary>
    ''' Holds the connection the import's books are read and saved with; the system database unless
    ''' the caller sets another.
    ''' </summary>
    Public Class CLS_ImportacionCartaPorte_DAL
        Public Property ConnectionString As String = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
    End Class
End Namespace
