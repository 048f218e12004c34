' Stands in for the outside library CartaPorteCore (its General enumerations), which cannot be had.
Namespace CartaPorteCore.General

    Public Class CLS_Enumeradores
        ''' <summary>Kind of a 1.0 location; its name is stored as TipoUbicacion, upper case like the 2.0+ values.</summary>
        Public Enum eTipoUbicacion
            ORIGEN
            DESTINO
        End Enum
    End Class

End Namespace
