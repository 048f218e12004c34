' Stand-in for the LORVAVEX framework's project selection: the local project list Projects.sys
' (CHK_NET CLS_Project / CLS_ProjectInfo), the licence web service MinetraLicenseService (it always
' refuses: GetProject gives Nothing) and CLS_Encryption (a plain reversible encoding, no key).
Imports System.IO
Imports System.Text.RegularExpressions

Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
    ''' <summary>A project: its server, login and the three databases CONFIG points at.</summary>
    Public Class CLS_ProjectInfo
        Public Property Id As Integer
        Public Property ConfigurationName As String = ""
        Public Property PasswordServer As String = ""
        Public Property PasswordUser As String = ""
        Public Property PasswordPassword As String = ""
        Public Property EbookDatabase As String = ""
        Public Property PasswordDatabase As String = ""
        Public Property EstuderDatabase As String = ""
        Public Property IdSerial As Integer
        Public Property LicenseObjectId As String = ""
        Public Property LicenseSerial As String = ""
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
    Public Class CLS_Project
        ''' <summary>
        ''' The project of the section [ProjectId=N] of Projects.sys beside the program (keys are the
        ''' CLS_ProjectInfo property names); Nothing when the file or the section is not there.
        ''' </summary>
        Public Function GetProjectFromSys(ProjectId As Integer) As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            Dim file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Projects.sys")
            If Not IO.File.Exists(file) Then Return Nothing
            Dim project As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = Nothing
            For Each line In IO.File.ReadAllLines(file)
                Dim section = Regex.Match(line.Trim(), "^\[ProjectId\s*=\s*(\d+)\s*\]$", RegexOptions.IgnoreCase)
                If section.Success Then
                    If project IsNot Nothing Then Exit For
                    If Convert.ToInt32(section.Groups(1).Value) = ProjectId Then project = New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo With {.Id = ProjectId}
                    Continue For
                End If
                Dim pos = line.IndexOf("="c)
                If project Is Nothing OrElse pos <= 0 Then Continue For
                Dim value = line.Substring(pos + 1).Trim()
                Select Case line.Substring(0, pos).Trim().ToUpperInvariant()
                    Case "CONFIGURATIONNAME" : project.ConfigurationName = value
                    Case "PASSWORDSERVER" : project.PasswordServer = value
                    Case "PASSWORDUSER" : project.PasswordUser = value
                    Case "PASSWORDPASSWORD" : project.PasswordPassword = value
                    Case "EBOOKDATABASE" : project.EbookDatabase = value
                    Case "PASSWORDDATABASE" : project.PasswordDatabase = value
                    Case "ESTUDERDATABASE" : project.EstuderDatabase = value
                    Case "IDSERIAL" : If value <> "" Then project.IdSerial = Convert.ToInt32(value)
                    Case "LICENSEOBJECTID" : project.LicenseObjectId = value
                    Case "LICENSESERIAL" : project.LicenseSerial = value
                End Select
            Next
            Return project
        End Function
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService
    ''' <summary>The service's login header.</summary>
    Public Class AuthSoapHd
        Public Property UserName As String
        Public Property Password As String
    End Class

    ''' <summary>A project as the licence service describes it.</summary>
    Public Class CLS_ProjectInfo
        Public Property Id As Integer
        Public Property ConfigurationName As String
        Public Property PasswordServer As String
        Public Property PasswordUser As String
        Public Property PasswordPassword As String
        Public Property EbookDatabase As String
        Public Property PasswordDatabase As String
        Public Property EstuderDatabsase As String
        Public Property LicenseObjectId As String
    End Class

    ''' <summary>The licence web service. This stand-in reaches no service and always refuses.</summary>
    Public Class Service
        Implements IDisposable

        Public Property AuthSoapHdValue As AuthSoapHd

        ''' <summary>Always Nothing: no project is granted by the stand-in.</summary>
        Public Function GetProject(ProjectId As Integer) As CLS_ProjectInfo
            Return Nothing
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace

Namespace LORVAVEX.PROCNASA.BusinessLayer
    ''' <summary>Plain reversible encoding (Base64 of UTF-8); it holds no key.</summary>
    Public Class CLS_Encryption
        Public Shared Function Encrypt(Value As String) As String
            Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Value))
        End Function
    End Class
End Namespace

Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_Encryption
        Inherits LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption
    End Class
End Namespace
