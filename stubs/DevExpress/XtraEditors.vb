' Plain stand-in for the DevExpress control suite: DevExpress.XtraEditors (form, panel, label, text
' and combo editors, progress bars), its Controls and Repository (editor settings) namespaces.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    Public Class FormIconOptions
        Private ReadOnly _form As Form

        Friend Sub New(form As Form)
            _form = form
        End Sub

        Public Property Icon As Icon
            Get
                Return _form.Icon
            End Get
            Set(value As Icon)
                If value IsNot Nothing Then _form.Icon = value
            End Set
        End Property
    End Class

    Public Class XtraForm
        Inherits Form

        Public Sub New()
            IconOptions = New FormIconOptions(Me)
        End Sub

        Public ReadOnly Property IconOptions As FormIconOptions
        Public ReadOnly Property Appearance As New AppearanceObject

        Protected Overrides Sub OnLoad(e As EventArgs)
            If Appearance.Options.UseImage AndAlso Appearance.Image IsNot Nothing Then BackgroundImage = Appearance.Image
            MyBase.OnLoad(e)
        End Sub
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A one-line label as wide as its text.</summary>
    Public Class LabelControl
        Inherits Label

        Public Sub New()
            AutoSize = True
        End Sub

        ''' <summary>
        ''' StyleController is stored and ignored in this stub. In DevExpress, assigning a style
        ''' controller applies its appearance settings to the editor.
        ''' </summary>
        Public Property StyleController As Object
    End Class

    Public Class TextEdit
        Inherits TextBox

        Public ReadOnly Property Properties As New RepositoryItemTextEdit
        Public Property MenuManager As Object
        Public Property StyleController As Object
    End Class

    Public Class ComboBoxEdit
        Inherits ComboBox

        Public Sub New()
            Properties = New RepositoryItemComboBox(Items)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemComboBox
        Public Property MenuManager As Object
        Public Property StyleController As Object

        ''' <summary>The text shown: a picked item or what was typed or set.</summary>
        Public Property EditValue As Object
            Get
                ' In this stub, EditValue is always the Text string, so a picked item comes back
                ' as its ToString result. In DevExpress, EditValue holds the selected item object
                ' itself.
                Return Text
            End Get
            Set(value As Object)
                Text = If(value Is Nothing, "", value.ToString())
            End Set
        End Property
    End Class

    ''' <summary>A bar filled to EditValue percent (0 to 100); may be set from any thread.</summary>
    Public Class ProgressBarControl
        Inherits Control

        Private _position As Integer

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public ReadOnly Property Properties As New RepositoryItemProgressBar
        Public Property MenuManager As Object
        Public Property StyleController As Object

        Public Property EditValue As Object
            Get
                Return _position
            End Get
            Set(value As Object)
                If InvokeRequired Then
                    BeginInvoke(New Action(Sub() EditValue = value))
                    Return
                End If
                ' The range is fixed at 0 to 100 in this stub. DevExpress clamps the position to
                ' Properties.Minimum and Maximum, and RepositoryItemProgressBar has neither
                ' property here.
                _position = Math.Max(0, Math.Min(100, CInt(value)))
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(SystemColors.Window)
            e.Graphics.FillRectangle(SystemBrushes.Highlight, 1, 1, CInt((Width - 2) * _position / 100), Height - 2)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
            If Properties.ShowTitle Then
                TextRenderer.DrawText(e.Graphics, _position & "%", Font, ClientRectangle, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
        End Sub
    End Class

    ''' <summary>A block that runs along the bar while Properties.Stopped is False.</summary>
    Public Class MarqueeProgressBarControl
        Inherits Control

        Private ReadOnly _timer As New Timer With {.Interval = 50}
        Private _offset As Integer

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            AddHandler _timer.Tick, Sub()
                                        If Not Properties.Stopped Then _offset = (_offset + 6) Mod (Width + 60)
                                        Invalidate()
                                    End Sub
        End Sub

        Public ReadOnly Property Properties As New RepositoryItemMarqueeProgressBar
        Public Property MenuManager As Object
        Public Property StyleController As Object
        Public Property EditValue As Object

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            _timer.Start()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(SystemColors.Window)
            If Not Properties.Stopped Then e.Graphics.FillRectangle(SystemBrushes.Highlight, _offset - 60, 1, 60, Height - 2)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Combo
    End Enum

    Public Class EditorButton
        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub

        Public ReadOnly Property Kind As ButtonPredefines
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>Settings of an editor; the designers wrap their changes in BeginInit/EndInit.</summary>
    Public Class RepositoryItem
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItem

        Friend Sub New(items As ComboBox.ObjectCollection)
            Me.Items = items
        End Sub

        Public ReadOnly Property Items As ComboBox.ObjectCollection
        ''' <summary>
        ''' Buttons is a plain list that nothing in this stub reads, so editor buttons added to it
        ''' are not drawn. DevExpress draws them, and the drop-down arrow seen here comes from the
        ''' WinForms ComboBox itself.
        ''' </summary>
        Public ReadOnly Property Buttons As New List(Of EditorButton)
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem

        Public Property ShowTitle As Boolean
    End Class

    Public Class RepositoryItemMarqueeProgressBar
        Inherits RepositoryItem

        Public Property Stopped As Boolean
    End Class

End Namespace
