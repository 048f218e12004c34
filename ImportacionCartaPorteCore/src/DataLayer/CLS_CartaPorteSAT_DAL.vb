Imports CartaPorteCore.DataLayer

Namespace DataLayer

    ' SAT copies of the sections that have no file of their own: the base BookName followed by
    ' "SAT", like the other SAT classes.

    Public Class CLS_ComplementoCartaPorteSAT_DAL
        Inherits CLS_ComplementoCartaPorte_DAL
        ''' <summary>
        ''' Only BookName is overridden; the inherited members of CLS_ComplementoCartaPorte_DAL do
        ''' the actual work against the SAT book.
        ''' </summary>
        Overrides ReadOnly Property BookName As String
            Get
                ' MyBase reaches the base getter rather than this override, so a base name B gives
                ' "BSAT".
                Return MyBase.BookName & "SAT"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Shares its base class with the GDT and VAL DocumentacionAduanera classes, so the three books
    ''' differ only in their suffix.
    ''' </summary>
    Public Class CLS_CartaPorteDocumentacionAduaneraSAT_DAL
        Inherits CLS_CartaPorteDocumentacionAduanera_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "SAT"
            End Get
        End Property
    End Class

    Public Class CLS_CartaPorteRegimenAduaneroCCPSAT_DAL
        Inherits CLS_CartaPorteRegimenAduaneroCCP_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "SAT"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' RemolqueCCP likewise has GDT and VAL counterparts; the suffix alone separates the three
    ''' books.
    ''' </summary>
    Public Class CLS_CartaPorteRemolqueCCPSAT_DAL
        Inherits CLS_CartaPorteRemolqueCCP_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "SAT"
            End Get
        End Property
    End Class

End Namespace
