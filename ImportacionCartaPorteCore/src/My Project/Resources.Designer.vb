Namespace My.Resources

    ''' <summary>The project's resources: procedure scripts, report SQL, grid layouts, report files, images and the program name.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ImportacionCartaPorteCore.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ProgramName() As String
            Get
                Return ResourceManager.GetString("ProgramName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CP_IMPORTGDT() As String
            Get
                Return ResourceManager.GetString("CP_IMPORTGDT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CP_IMPORTSAT() As String
            Get
                Return ResourceManager.GetString("CP_IMPORTSAT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CP_IMPORTVAL() As String
            Get
                Return ResourceManager.GetString("CP_IMPORTVAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RPT_USP_GetQRCode() As String
            Get
                Return ResourceManager.GetString("RPT_USP_GetQRCode", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SP_UpdateImportadoControlImportacion() As String
            Get
                Return ResourceManager.GetString("SP_UpdateImportadoControlImportacion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property USP_RPT_GETFACTURASPAGOSVAL() As String
            Get
                Return ResourceManager.GetString("USP_RPT_GETFACTURASPAGOSVAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property USP_RPT_GETPAGOSVAL() As String
            Get
                Return ResourceManager.GetString("USP_RPT_GETPAGOSVAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_DATOS_MERCANCIAS() As String
            Get
                Return ResourceManager.GetString("usp_DATOS_MERCANCIAS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_GetFolAct() As String
            Get
                Return ResourceManager.GetString("usp_GetFolAct", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_GetXML() As String
            Get
                Return ResourceManager.GetString("usp_GetXML", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_COMPROBANTE_CARTA_PORTE_AUTOTRANSPORTE() As String
            Get
                Return ResourceManager.GetString("usp_RPT_COMPROBANTE_CARTA_PORTE_AUTOTRANSPORTE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_COMPROBANTE_CARTA_PORTE_AUTOTRANSPORTEDET() As String
            Get
                Return ResourceManager.GetString("usp_RPT_COMPROBANTE_CARTA_PORTE_AUTOTRANSPORTEDET", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_COMPROBANTE_CARTA_PORTE_CartaPorte() As String
            Get
                Return ResourceManager.GetString("usp_RPT_COMPROBANTE_CARTA_PORTE_CartaPorte", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_COMPROBANTE_CARTA_PORTE_Maestra() As String
            Get
                Return ResourceManager.GetString("usp_RPT_COMPROBANTE_CARTA_PORTE_Maestra", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_COMPROBANTE_CARTA_PORTE_TIPOSFIGURA() As String
            Get
                Return ResourceManager.GetString("usp_RPT_COMPROBANTE_CARTA_PORTE_TIPOSFIGURA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_COMPROBANTE_CARTA_PORTE_Ubicacion() As String
            Get
                Return ResourceManager.GetString("usp_RPT_COMPROBANTE_CARTA_PORTE_Ubicacion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_COMPROBANTE_CARTA_PORTE_Ubicaciones() As String
            Get
                Return ResourceManager.GetString("usp_RPT_COMPROBANTE_CARTA_PORTE_Ubicaciones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_CFD() As String
            Get
                Return ResourceManager.GetString("usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_CFD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_SRecibidas09DET() As String
            Get
                Return ResourceManager.GetString("usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_SRecibidas09DET", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_SRecibidas09Enc() As String
            Get
                Return ResourceManager.GetString("usp_RPT_COMPROBANTE_CARTA_PORTE_VAL_SRecibidas09Enc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_COMPROBANTE_CARTA_PORTE_gComprobantesDet() As String
            Get
                Return ResourceManager.GetString("usp_RPT_COMPROBANTE_CARTA_PORTE_gComprobantesDet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_COMPROBANTE_CARTA_PORTE_gComprobantesEnc() As String
            Get
                Return ResourceManager.GetString("usp_RPT_COMPROBANTE_CARTA_PORTE_gComprobantesEnc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_GETCOMPROBANTESVAL() As String
            Get
                Return ResourceManager.GetString("usp_RPT_GETCOMPROBANTESVAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_GET_COMERCIOEXTERIORVAL() As String
            Get
                Return ResourceManager.GetString("usp_RPT_GET_COMERCIOEXTERIORVAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_RPT_ValidanetRetenciones() As String
            Get
                Return ResourceManager.GetString("usp_RPT_ValidanetRetenciones", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_ValidAndInsertControlImportacion() As String
            Get
                Return ResourceManager.GetString("usp_ValidAndInsertControlImportacion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LayoutSubset_CPImpCartaPorteGDT() As String
            Get
                Return ResourceManager.GetString("LayoutSubset_CPImpCartaPorteGDT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LayoutSubset_CPImpCartaPorteSAT() As String
            Get
                Return ResourceManager.GetString("LayoutSubset_CPImpCartaPorteSAT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LayoutSubset_CPImpCartaPorteVAL() As String
            Get
                Return ResourceManager.GetString("LayoutSubset_CPImpCartaPorteVAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Rpt_ComplementoCartaPorteGDTV1() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Rpt_ComplementoCartaPorteGDTV1", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property Rpt_ComplementoCartaPorteSATV1() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Rpt_ComplementoCartaPorteSATV1", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property Rpt_ComplementoCartaPorteVALV1() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Rpt_ComplementoCartaPorteVALV1", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property CartaPorteImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CartaPorteImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Documents_Search() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Documents_Search", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EmitidosBarButtonItem_ImageOptions_LargeImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EmitidosBarButtonItem_ImageOptions_LargeImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ExportXML() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExportXML", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InsertTable_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertTable_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PDF() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PDF", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property XML_Data_2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("XML_Data_2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
