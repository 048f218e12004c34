' Plain stand-in for the DevExpress control suite: DevExpress.XtraBars (bar items and their click
' event) and DevExpress.XtraBars.Ribbon (a ribbon that shows each page's groups as buttons).
Imports DevExpress.Utils
Imports DevExpress.XtraBars.Ribbon

Namespace DevExpress.XtraBars

    Public Enum BarItemLinkAlignment
        [Default]
        Left
        Right
    End Enum

    Public Class BarItemImageOptions
        Public Property Image As Image
        Public Property LargeImage As Image
        ''' <summary>
        ''' LargeImageIndex and DisabledLargeImageIndex are stored but never read in this stub,
        ''' because Rebuild takes only LargeImage or Image. In DevExpress, a ribbon button can take
        ''' its large image by index from the ribbon's image collection.
        ''' </summary>
        Public Property LargeImageIndex As Integer = -1
        Public Property DisabledLargeImageIndex As Integer = -1
        Public Property AllowGlyphSkinning As DefaultBoolean
    End Class

    Public Class ItemClickEventArgs
        Inherits EventArgs

        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As BarItem
    End Class

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    Public Class BarItem
        Private _caption As String = ""
        Friend Ribbon As RibbonControl

        Public Property Name As String
        Public Property Id As Integer
        Public ReadOnly Property ImageOptions As New BarItemImageOptions

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                Ribbon?.Rebuild()
            End Set
        End Property

        Public Event ItemClick As ItemClickEventHandler

        Friend Sub PerformClick()
            ' This stub raises only the item's own ItemClick. DevExpress also raises ItemClick on
            ' the RibbonControl for every item that is clicked, and nothing here does that.
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me))
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    Public Class BarEditItem
        Inherits BarItem

        Public Property Alignment As BarItemLinkAlignment
        Public Property EditWidth As Integer
    End Class

End Namespace

Namespace DevExpress.XtraBars.Ribbon

    Public Class RibbonPageGroup
        Private _text As String = ""
        Friend Ribbon As RibbonControl

        Public Sub New()
            ItemLinks = New NotifyingCollection(Of BarItem)(Sub() Ribbon?.Rebuild())
        End Sub

        Public Property Name As String
        Public ReadOnly Property ItemLinks As NotifyingCollection(Of BarItem)

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                Ribbon?.Rebuild()
            End Set
        End Property
    End Class

    Public Class RibbonPage
        Private _text As String = ""
        Friend Ribbon As RibbonControl

        Public Sub New()
            Groups = New NotifyingCollection(Of RibbonPageGroup)(Sub() Ribbon?.Rebuild())
        End Sub

        Public Property Name As String
        Public ReadOnly Property Groups As NotifyingCollection(Of RibbonPageGroup)

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                Ribbon?.Rebuild()
            End Set
        End Property
    End Class

    Public Class RibbonQuickAccessToolbar
        Public Property ShowCustomizeItem As Boolean = True
    End Class

    ''' <summary>
    ''' Docked at the top; one tab per page, in it one box per group holding one button per item
    ''' link. A button click raises the item's ItemClick.
    ''' </summary>
    Public Class RibbonControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _tabs As New TabControl With {.Dock = DockStyle.Fill}
        Private _initCount As Integer

        Public Sub New()
            Pages = New NotifyingCollection(Of RibbonPage)(AddressOf Rebuild)
            Dock = DockStyle.Top
            Height = 130
            Controls.Add(_tabs)
        End Sub

        Public ReadOnly Property Items As New List(Of BarItem)
        Public ReadOnly Property Pages As NotifyingCollection(Of RibbonPage)
        Public Property MaxItemId As Integer
        Public ReadOnly Property ApplicationButtonImageOptions As New BarItemImageOptions
        Public ReadOnly Property ExpandCollapseItem As New BarButtonItem
        ''' <summary>
        ''' In this stub, SearchEditItem, ExpandCollapseItem, Toolbar and
        ''' ApplicationButtonImageOptions are kept but never drawn, because Rebuild shows only
        ''' pages, groups and item links. DevExpress draws these parts of the ribbon.
        ''' </summary>
        Public ReadOnly Property SearchEditItem As New BarEditItem
        Public ReadOnly Property Toolbar As New RibbonQuickAccessToolbar

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initCount += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initCount -= 1
            Rebuild()
        End Sub

        Friend Sub Rebuild()
            If _initCount > 0 Then Return
            If InvokeRequired Then
                BeginInvoke(New Action(AddressOf Rebuild))
                Return
            End If
            Dim selected = _tabs.SelectedIndex
            For Each old As TabPage In _tabs.TabPages
                old.Dispose()
            Next
            _tabs.TabPages.Clear()
            For Each page In Pages
                page.Ribbon = Me
                Dim tab As New TabPage(page.Text)
                Dim groupsPanel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False}
                tab.Controls.Add(groupsPanel)
                For Each group In page.Groups
                    group.Ribbon = Me
                    Dim box As New GroupBox With {.Text = group.Text, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
                    Dim buttons As New FlowLayoutPanel With {.Location = New Point(6, 18), .AutoSize = True, .WrapContents = False}
                    box.Controls.Add(buttons)
                    For Each item In group.ItemLinks
                        item.Ribbon = Me
                        Dim button As New Button With {.Text = item.Caption, .AutoSize = True, .MinimumSize = New Size(70, 0),
                            .Image = If(item.ImageOptions.LargeImage, item.ImageOptions.Image), .TextImageRelation = TextImageRelation.ImageAboveText}
                        AddHandler button.Click, Sub() item.PerformClick()
                        buttons.Controls.Add(button)
                    Next
                    groupsPanel.Controls.Add(box)
                Next
                _tabs.TabPages.Add(tab)
            Next
            If selected >= 0 AndAlso selected < _tabs.TabPages.Count Then _tabs.SelectedIndex = selected
        End Sub
    End Class

    Public Class ApplicationMenu
        Inherits Component
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' This stub's RibbonForm is a plain XtraForm, so an attached ribbon stays an ordinary control
    ''' docked at the top. DevExpress's RibbonForm merges the ribbon into the form's title bar.
    ''' </summary>
    Public Class RibbonForm
        Inherits DevExpress.XtraEditors.XtraForm
    End Class

End Namespace
