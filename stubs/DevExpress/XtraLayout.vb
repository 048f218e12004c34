' Plain stand-in for the DevExpress control suite: DevExpress.XtraLayout. The layout control puts each
' item's control in the item's rectangle (after the item's caption, which it draws).
Imports DevExpress.Utils

Namespace DevExpress.XtraLayout

    Public Class BaseLayoutItem
        Implements ISupportInitialize

        Public Property Name As String
        Public Property Location As Point
        Public Property Size As Size
        Public Property Text As String = ""
        Public Property TextSize As Size
        Public Property TextVisible As Boolean = True
        Public Property CustomizationFormText As String

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LayoutControlItem
        Inherits BaseLayoutItem

        Public Property Control As Control
    End Class

    Public Class EmptySpaceItem
        Inherits BaseLayoutItem

        Public Property AllowHotTrack As Boolean
    End Class

    Public Class LayoutControlGroup
        Inherits BaseLayoutItem

        Public ReadOnly Property Items As New List(Of BaseLayoutItem)
        Public Property EnableIndentsWithoutBorders As DefaultBoolean
        Public Property GroupBordersVisible As Boolean = True
    End Class

    Public Class OptionsCustomizationForm
        Public Property DesignTimeCustomizationFormPositionAndSize As Rectangle
    End Class

    Public Class LayoutControl
        Inherits Control
        Implements ISupportInitialize

        ' Space between the control's edge and the root's items, and inside each item.
        Private Const OuterMargin As Integer = 10, ItemPadding As Integer = 2

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Root As LayoutControlGroup
        Public ReadOnly Property OptionsCustomizationForm As New OptionsCustomizationForm

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            PerformLayout()
            Invalidate()
        End Sub

        Private Function ItemBounds(item As BaseLayoutItem) As Rectangle
            Return New Rectangle(OuterMargin + item.Location.X + ItemPadding, OuterMargin + item.Location.Y + ItemPadding,
                                 item.Size.Width - 2 * ItemPadding, item.Size.Height - 2 * ItemPadding)
        End Function

        ''' <summary>Width of an item's caption column (at least what its text needs here), 0 when hidden.</summary>
        Private Function CaptionWidth(item As BaseLayoutItem) As Integer
            If Not item.TextVisible OrElse item.TextSize.Width = 0 Then Return 0
            Return Math.Max(item.TextSize.Width, TextRenderer.MeasureText(item.Text, Font).Width) + 3
        End Function

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If Root Is Nothing Then Return
            ' This stub places only the direct LayoutControlItems of Root. Items inside nested
            ' LayoutControlGroups get no bounds, and group borders and captions are not drawn,
            ' whereas DevExpress lays out the whole item tree.
            For Each item In Root.Items.OfType(Of LayoutControlItem)()
                If item.Control Is Nothing Then Continue For
                Dim r = ItemBounds(item), w = CaptionWidth(item)
                item.Control.Bounds = New Rectangle(r.X + w, r.Y, r.Width - w, r.Height)
            Next
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Root Is Nothing Then Return
            For Each item In Root.Items.OfType(Of LayoutControlItem)()
                Dim r = ItemBounds(item), w = CaptionWidth(item)
                If w = 0 Then Continue For
                TextRenderer.DrawText(e.Graphics, item.Text, Font, New Rectangle(r.X, r.Y, w, r.Height), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
            Next
        End Sub
    End Class

End Namespace
