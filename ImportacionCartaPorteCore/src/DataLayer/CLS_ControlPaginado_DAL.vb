Namespace DataLayer

    ''' <summary>
    ''' Paging control (columns in EntityObjects.CLS_ControlPaginado_Info.FieldNames): one book for
    ''' every module, whose rows are told apart by Satelite. The GDT and VAL classes keep the base
    ''' BookName, as the SAT one does.
    ''' </summary>
    Public Class CLS_ControlPaginado_DAL
        Overridable ReadOnly Property BookName As String
            Get
                Return "ControlPaginado"
            End Get
        End Property
    End Class

    Public Class CLS_ControlPaginadoGDT_DAL
        Inherits CLS_ControlPaginado_DAL
    End Class

    Public Class CLS_ControlPaginadoVAL_DAL
        Inherits CLS_ControlPaginado_DAL
    End Class
End Namespace
