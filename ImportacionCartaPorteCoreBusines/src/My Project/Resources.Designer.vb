Namespace My.Resources

    ''' <summary>The project's resources: the control-import scripts and the menu and background images.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ImportacionCartaPorteCore.BusinessLayer.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property usp_ValidAndInsertControlImportacion() As String
            Get
                Return ResourceManager.GetString("usp_ValidAndInsertControlImportacion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_GetXML() As String
            Get
                Return ResourceManager.GetString("usp_GetXML", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SP_UpdateImportadoControlImportacion() As String
            Get
                Return ResourceManager.GetString("SP_UpdateImportadoControlImportacion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property usp_GetFolAct() As String
            Get
                Return ResourceManager.GetString("usp_GetFolAct", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EmitidosBarButtonItem_ImageOptions_LargeImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EmitidosBarButtonItem_ImageOptions_LargeImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InsertTable_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InsertTable_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CartaPorteImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CartaPorteImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
