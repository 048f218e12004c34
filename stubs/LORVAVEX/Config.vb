' Stand-in for the LORVAVEX framework's configuration reader: a plain key=value file
' <FileSysName>.sys (Server, Username, Password, DbSystem, DbPass, DbEstuder, ProjectName).
Imports System.IO

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_Config99
        Private ReadOnly m_File As String

        Public Server As String = ""
        Public Username As String = ""
        Public Password As String = ""
        Public DbSystem As String = ""
        Public DbPass As String = ""
        Public DbEstuder As String = ""
        Public ProjectName As String = ""
        Public LicenseCode As String = ""
        Public ProjectCode As String = ""
        Public LicenseObjectId As Object
        Public LicenseSerial As String = ""
        Public SystemConnectionString As String = ""
        Public PassConnectionString As String = ""
        Public EstuderConnectionString As String = ""
        Public CONN_STRING_SIST As String = ""
        Public CONN_STRING_PASS As String = ""
        Public CONN_STRING_BOOK As String = ""
        Public CLAVE_SISTEMA As String = ""

        Public Sub New(FileSysName As String)
            Me.New(FileSysName, AppDomain.CurrentDomain.BaseDirectory)
        End Sub

        Public Sub New(FileSysName As String, Path As String)
            m_File = IO.Path.Combine(Path, FileSysName & ".sys")
        End Sub

        Public Sub Read()
            If Not File.Exists(m_File) Then Throw New FileNotFoundException("No se encontró el archivo de configuración " & m_File)
            For Each line In File.ReadAllLines(m_File)
                Dim pos = line.IndexOf("="c)
                If pos <= 0 Then Continue For
                Dim value = line.Substring(pos + 1).Trim()
                Select Case line.Substring(0, pos).Trim().ToUpperInvariant()
                    Case "SERVER" : Server = value
                    Case "USERNAME" : Username = value
                    Case "PASSWORD" : Password = value
                    Case "DBSYSTEM" : DbSystem = value
                    Case "DBPASS" : DbPass = value
                    Case "DBESTUDER" : DbEstuder = value
                    Case "PROJECTNAME" : ProjectName = value
                End Select
            Next
            SystemConnectionString = ConnectionString(DbSystem)
            PassConnectionString = ConnectionString(DbPass)
            EstuderConnectionString = ConnectionString(DbEstuder)
        End Sub

        Private Function ConnectionString(Database As String) As String
            Return String.Format("server={0};uid={1};pwd={2};database={3}", Server, Username, Password, Database)
        End Function
    End Class
End Namespace
