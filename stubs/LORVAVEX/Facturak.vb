' Stand-in for the LORVAVEX invoicing satellite (Facturak) pieces its forms call: the general
' configuration (book eFact_GeneralConfig), the branches (book eFact_Sucursales), the payment
' complement entity and the two interface-settings books, each holding one document
' ("InterfazStoreProcCfg", "Conexion Servidor").
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
    Public Class CLS_GeneralConfigInfo
        ''' <summary>num_doc of the configuration document; 0 when there is none (defaults).</summary>
        Public Property Id As Integer
        Public Property SeriePago As String = ""
        Public Property LugarExpedicion As String = ""
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
    Public Class CLS_GeneralConfigBAL
        Public Const BookName As String = "eFact_GeneralConfig"

        ''' <summary>The first document of eFact_GeneralConfig; empty defaults when the book or the document is not there.</summary>
        Public Function GetGeneralConfig() As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
            Dim info As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
            If New CLS_MAESTRA().GetHeaderTableName(BookName) Is Nothing Then Return info
            Dim rows = New CLS_BookDataset(BookName, "").HeaderTable.Select("", "num_doc")
            If rows.Length = 0 Then Return info
            info.Id = CInt(rows(0)("num_doc"))
            info.SeriePago = rows(0)("SeriePago").ToString()
            info.LugarExpedicion = rows(0)("LugarExpedicion").ToString()
            Return info
        End Function
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
    Public Class CLS_SurcursalInfo
        Public Property SucursalID As String
        Public Property Nombre As String
        Public Property CodigoPostal As String
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
    ''' <summary>The payment complement (Pagos) of an invoice being made.</summary>
    Public Class CLS_Pago
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
    Public Class CLS_SucursalBAL
        Public Const BookName As String = "eFact_Sucursales"

        ''' <summary>The documents of eFact_Sucursales in num_doc order; none when the book is not installed.</summary>
        Public Function GetSucursales() As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_SurcursalInfo)
            Dim list As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_SurcursalInfo)
            If New CLS_MAESTRA().GetHeaderTableName(BookName) Is Nothing Then Return list
            For Each dr In New CLS_BookDataset(BookName, "").HeaderTable.Select("", "num_doc")
                list.Add(New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_SurcursalInfo With {
                    .SucursalID = dr("SucursalID").ToString(), .Nombre = dr("Nombre").ToString(), .CodigoPostal = dr("CodigoPostal").ToString()})
            Next
            Return list
        End Function
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

    ''' <summary>Settings of the stored-procedure interface: one document of the book InterfazStoreProcCfg.</summary>
    Public Class CLS_InterfazStoreProcedureBAL
        Public Const BookName As String = "InterfazStoreProcCfg"

        Public Shared Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Return New CLS_BookStructure(BookName, AssemblyName).
                AddHeader("Servidor", GetType(String)).
                AddHeader("BaseDatos", GetType(String)).
                AddHeader("StoreProcedure", GetType(String)).
                AddHeader("Activo", GetType(Boolean))
        End Function

        Public Function GetDocumentId() As Integer
            Return OneDocumentBook.GetDocumentId(BookName)
        End Function
    End Class

    ''' <summary>Connection to the Microsoft Dynamics GP server: one document of the book "Conexion Servidor".</summary>
    Public Class CLS_InterfazMsDynamicsGPBAL
        Public Const BookName As String = "Conexion Servidor"

        Public Shared Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Return New CLS_BookStructure(BookName, AssemblyName).
                AddHeader("Servidor", GetType(String)).
                AddHeader("BaseDatos", GetType(String)).
                AddHeader("Usuario", GetType(String)).
                AddHeader("Password", GetType(String))
        End Function

        Public Function GetDocumentId() As Integer
            Return OneDocumentBook.GetDocumentId(BookName)
        End Function
    End Class

    Friend Module OneDocumentBook
        ''' <summary>The num_doc of the book's one (first) document, created empty when the book has none.</summary>
        Public Function GetDocumentId(BookName As String) As Integer
            Dim data As New CLS_BookDataset(BookName, "")
            If data.HeaderTable.Rows.Count = 0 Then
                data.HeaderTable.Rows.Add(data.HeaderTable.NewRow())
                data.Update()
            End If
            Return CInt(data.HeaderTable.Compute("MIN(num_doc)", ""))
        End Function
    End Module

End Namespace
