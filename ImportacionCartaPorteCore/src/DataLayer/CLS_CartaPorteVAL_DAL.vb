Imports CartaPorteCore.DataLayer

Namespace DataLayer

    ' VALIDANET copies of every Carta Porte section: the base BookName followed by "VAL".

    Public Class CLS_ComplementoCartaPorteVAL_DAL
        Inherits CLS_ComplementoCartaPorte_DAL
        ''' <summary>
        ''' Only BookName changes; every other member of CLS_ComplementoCartaPorte_DAL is inherited,
        ''' so this class works the same way against the VAL book.
        ''' </summary>
        Overrides ReadOnly Property BookName As String
            Get
                ' MyBase calls the base getter non-virtually, so there is no loop back into this
                ' override; a base name B gives "BVAL".
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Inherits the section's base class directly, not a GDT class, so only the single "VAL" suffix
    ''' is added.
    ''' </summary>
    Public Class CLS_CartaPorteUbicacionVAL_DAL
        Inherits CLS_CartaPorteUbicacion_DAL
        Overrides ReadOnly Property BookName As String
            Get
                ' The name is built on each read, so renaming the base book renames this one too.
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteMercanciaVAL_DAL
        Inherits CLS_CartaPorteMercancia_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Shares its base class with the GDT Pedimento class; only the suffix keeps the two books
    ''' apart.
    ''' </summary>
    Public Class CLS_CartaPortePedimentoVAL_DAL
        Inherits CLS_CartaPortePedimento_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteGuiaIdentificacionVAL_DAL
        Inherits CLS_CartaPorteGuiaIdentificacion_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This section also has SAT and GDT copies, so four classes rely on the same base name.
    ''' </summary>
    Public Class CLS_CartaPorteDocumentacionAduaneraVAL_DAL
        Inherits CLS_CartaPorteDocumentacionAduanera_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The section's data logic lives in the base class; this class contributes only the "VAL"
    ''' name.
    ''' </summary>
    Public Class CLS_CartaPorteRegimenAduaneroCCPVAL_DAL
        Inherits CLS_CartaPorteRegimenAduaneroCCP_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteRemolqueCCPVAL_DAL
        Inherits CLS_CartaPorteRemolqueCCP_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteAutoTransporteFederalVAL_DAL
        Inherits CLS_CartaPorteAutoTransporteFederal_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each transport mode has its own base class and therefore its own VAL book.
    ''' </summary>
    Public Class CLS_CartaPorteTransporteMaritimoVAL_DAL
        Inherits CLS_CartaPorteTransporteMaritimo_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteTransporteAereoVAL_DAL
        Inherits CLS_CartaPorteTransporteAereo_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteTransporteFerroviarioVAL_DAL
        Inherits CLS_CartaPorteTransporteFerroviario_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Carro derives from its own base class rather than from TransporteFerroviario, so it gets a
    ''' separate VAL book as long as the base names differ.
    ''' </summary>
    Public Class CLS_CartaPorteTransporteFerroviarioCarroVAL_DAL
        Inherits CLS_CartaPorteTransporteFerroviarioCarro_DAL
        Overrides ReadOnly Property BookName As String
            Get
                ' A base name B gives "BVAL", the same rule the TransporteFerroviario class above
                ' uses.
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPortePropietarioVAL_DAL
        Inherits CLS_CartaPortePropietario_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteOperadorVAL_DAL
        Inherits CLS_CartaPorteOperador_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteNotificadoVAL_DAL
        Inherits CLS_CartaPorteNotificado_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A new section needs its own subclass of its base class here, appending "VAL" in the same
    ''' way.
    ''' </summary>
    Public Class CLS_CartaPorteArrendatarioVAL_DAL
        Inherits CLS_CartaPorteArrendatario_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class

End Namespace
