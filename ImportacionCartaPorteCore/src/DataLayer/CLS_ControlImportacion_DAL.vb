Namespace DataLayer

    ''' <summary>
    ''' Import-control records (columns in EntityObjects.CLS_ControlImportacion_Info.FieldName). Each
    ''' module keeps its own book: this base name followed by SAT, GDT or VAL.
    ''' </summary>
    Public Class CLS_ControlImportacion_DAL
        Overridable ReadOnly Property BookName As String
            Get
                Return "ControlImportacion"
            End Get
        End Property
    End Class

    Public Class CLS_ControlImportacionGDT_DAL
        Inherits CLS_ControlImportacion_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "GDT"
            End Get
        End Property
    End Class

    Public Class CLS_ControlImportacionVAL_DAL
        Inherits CLS_ControlImportacion_DAL
        Overrides ReadOnly Property BookName As String
            Get
                Return MyBase.BookName & "VAL"
            End Get
        End Property
    End Class
End Namespace
