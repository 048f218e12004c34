' Stands in for the outside library CFDLib (CFDLib.Entities.Complementos.CLS_CartaPorte_Info), which cannot be had.
Namespace CFDLib.Entities.Complementos

    ''' <summary>
    ''' The Carta Porte complement of one CFDI: its Version and the root of the version read.
    ''' </summary>
    Public Class CLS_CartaPorte_Info
        Public Property Version As String
        Public Property CartaPorte10 As Global.CFDLib.Entities.Complementos.CartaPorte.CartaPorte
        Public Property CartaPorte20 As Global.CFDLib.Entities.Complementos.CartaPorte20.CartaPorte
        Public Property CartaPorte30 As Global.CFDLib.Entities.Complementos.CartaPorte30.CartaPorte
        Public Property CartaPorte31 As Global.CFDLib.Entities.Complementos.CartaPorte31.CartaPorte
    End Class

End Namespace
