' Removes from a book dataset's header table each row whose named column holds the given
' identifier.
Imports System.Collections.Generic
Imports System.Data
Imports ImportacionCartaPorteCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.common.API
Imports System.Linq
Imports LORVAVEX.MINETRA.Fiscal.CARTAPORTE.BusinessLayer
Imports LORVAVEX.MINETRA.Fiscal.CFDI.Csv
Imports LORVAVEX.MINETRA.CoreFoundation.comunication.BusinessLayer


Partial Public Class CLS_ImportacionCartaPorte_BAL

    Private Sub Descartar(ByVal bds As CLS_BookDataset, ByVal id As String, column As String)
        ' Select returns a separate array of matching rows, so removing them from the table inside
        ' this loop does not disturb the loop, and no match leaves the table unchanged.
        For Each dr As DataRow In bds.HeaderTable.Select(String.Format("{0}='{1}'", column, id))
            bds.HeaderTable.Rows.Remove(dr)
        Next
    End Sub

End Class
