Imports CartaPorteCore.DataLayer

Namespace DataLayer

    ' GUARDATA copies of every Carta Porte section: the base BookName followed by "GDT".

    Public Class CLS_ComplementoCartaPorteGDT_DAL
        Inherits CLS_ComplementoCartaPorte_DAL
        ''' <summary>
        ''' Only BookName is overridden; every other member is inherited from
        ''' CLS_ComplementoCartaPorte_DAL, so this class works the same way, just against a
        ''' different book.
        ''' </summary>
        Overrides ReadOnly Property BookName As String
            Get
                ' MyBase calls the base getter directly rather than this override, so there is no
                ' recursion; a base name B gives "BGDT".
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Derives straight from the section's base class rather than from another GDT class, so "GDT"
    ''' is appended exactly once.
    ''' </summary>
    Public Class CLS_CartaPorteUbicacionGDT_DAL
        Inherits CLS_CartaPorteUbicacion_DAL
        Overrides ReadOnly Property BookName As String
            Get
                ' The suffix is added on every read, not stored, so renaming the base book also
                ' renames this GDT book.
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteMercanciaGDT_DAL
        Inherits CLS_CartaPorteMercancia_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Like the other GDT classes, this one shares its base class with its VAL counterpart, so the
    ''' two books are told apart only by their suffix.
    ''' </summary>
    Public Class CLS_CartaPortePedimentoGDT_DAL
        Inherits CLS_CartaPortePedimento_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The section's read and save logic stays in the base class; this subclass supplies only the
    ''' book name.
    ''' </summary>
    Public Class CLS_CartaPorteGuiaIdentificacionGDT_DAL
        Inherits CLS_CartaPorteGuiaIdentificacion_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteDocumentacionAduaneraGDT_DAL
        Inherits CLS_CartaPorteDocumentacionAduanera_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This section and the two after it also have SAT copies, so the same base name is used for
    ''' three books that differ only in suffix.
    ''' </summary>
    Public Class CLS_CartaPorteRegimenAduaneroCCPGDT_DAL
        Inherits CLS_CartaPorteRegimenAduaneroCCP_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteRemolqueCCPGDT_DAL
        Inherits CLS_CartaPorteRemolqueCCP_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteAutoTransporteFederalGDT_DAL
        Inherits CLS_CartaPorteAutoTransporteFederal_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each transport mode has its own base class, so each gets its own GDT book.
    ''' </summary>
    Public Class CLS_CartaPorteTransporteMaritimoGDT_DAL
        Inherits CLS_CartaPorteTransporteMaritimo_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteTransporteAereoGDT_DAL
        Inherits CLS_CartaPorteTransporteAereo_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteTransporteFerroviarioGDT_DAL
        Inherits CLS_CartaPorteTransporteFerroviario_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Carro has its own base class, separate from TransporteFerroviario, so the two GDT books have
    ''' different names only while their base names differ.
    ''' </summary>
    Public Class CLS_CartaPorteTransporteFerroviarioCarroGDT_DAL
        Inherits CLS_CartaPorteTransporteFerroviarioCarro_DAL
        Overrides ReadOnly Property BookName As String
            Get
                ' A base name B gives "BGDT", just as for the TransporteFerroviario class above.
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPortePropietarioGDT_DAL
        Inherits CLS_CartaPortePropietario_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteOperadorGDT_DAL
        Inherits CLS_CartaPorteOperador_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteNotificadoGDT_DAL
        Inherits CLS_CartaPorteNotificado_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A new section needs its own subclass of that section's base class, appending "GDT" the same
    ''' way.
    ''' </summary>
    Public Class CLS_CartaPorteArrendatarioGDT_DAL
        Inherits CLS_CartaPorteArrendatario_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

End Namespace
