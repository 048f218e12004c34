' Ribbon button clicks on this main MDI form are each mapped to a fixed option code and sent
' through ExecuteOption. That method builds a CLS_MenuOption for the code, with this form as
' parent, and runs it under a wait cursor.
Imports System.Windows.Forms
Imports ImportacionCartaPorte.Classes
Imports LORVAVEX.MINETRA.WinForms
Public Class xICM100010
    Inherits MinetraMainMenuRibbonMDIForm

    Private Sub ExecuteOption(ByVal OptionName As String)
        ' bEnableEvents guards against re-entry, so clicks that arrive while an option is running
        ' are ignored.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                With New CLS_MenuOption(OptionName) With {.ParentForm = Me}
                    .PerformOption()
                End With
            Catch ex As Exception
                ' Exceptions are shown with their stack trace rather than rethrown, so the menu
                ' stays usable.
                MessageBox.Show($"{ex.Message}{vbCrLf}{ex.StackTrace}")
            Finally
                ' The cleanup in Finally runs after success or failure, which means a failed
                ' option cannot leave events disabled or the wait cursor stuck.
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub CHKAuditaNETBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CHKAuditaNETBarButtonItem.ItemClick
        ExecuteOption("CHKA")
    End Sub

    Private Sub CHKGuardataBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CHKGuardataBarButtonItem.ItemClick
        ExecuteOption("CHKG")
    End Sub

    Private Sub CHKValidaNETBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CHKValidaNETBarButtonItem.ItemClick
        ExecuteOption("CHKV")
    End Sub

    Private Sub CHKImpCPBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CHKImpCPBarButtonItem.ItemClick
        ExecuteOption("CHK")
    End Sub

    Private Sub DatosEmpresaBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DatosEmpresaBarButtonItem.ItemClick
        ExecuteOption("ICAQ")
    End Sub

    Private Sub ControlCatalogosBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ControlCatalogosBarButtonItem.ItemClick
        ' As with the other handlers, the code string is passed unchanged, and the option class
        ' decides what it opens.
        ExecuteOption("ICAK")
    End Sub
End Class
