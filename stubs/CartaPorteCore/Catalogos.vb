' Stands in for the outside library CartaPorteCore (its SAT Carta Porte catalog books), which cannot
' be had. Each catalog is a book "CartaPorte<Catalog>" of keys and descriptions.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace CartaPorteCore.BusinessLayer.Catalogos

    ''' <summary>Base of the catalog classes: the book is named after the class (CLS_X_BAL → CartaPorteX).</summary>
    Public MustInherit Class CLS_Catalogo_BAL
        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim nombre = Me.GetType().Name.Substring(4, Me.GetType().Name.Length - 8)
            If Not nombre.StartsWith("CartaPorte") Then nombre = "CartaPorte" & nombre
            Return New CLS_BookStructure(nombre, AssemblyName).AddHeader("Clave", GetType(String)).AddHeader("Descripcion", GetType(String))
        End Function
    End Class

    Public Class CLS_ClaveProdServCP_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_ClaveProdSTCC_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_ClaveTipoCarga_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_ClaveUnidadPeso_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_ConfigAutoTransporte_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_Contenedor_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_ContenedorMaritimo_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_CveTransporte_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_DerechosDePaso_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_Estaciones_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_MaterialPeligroso_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_NumAutorizacionNaviero_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_SubTipoRem_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_TipoCarro_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_TipoDeServicio_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_TipoEmbalaje_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_TipoEstacion_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_TipoPermiso_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_CodigoTransporteAereo_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_ConfigMaritima_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_Localidad_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_Municipio_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_Colonia_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_TipoDeTrafico_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_ParteTransporte_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_FiguraTransporte_BAL : Inherits CLS_Catalogo_BAL : End Class
    Public Class CLS_CartaPorteCatalogosVersiones_BAL : Inherits CLS_Catalogo_BAL : End Class

End Namespace
