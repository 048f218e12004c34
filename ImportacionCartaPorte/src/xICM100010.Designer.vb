<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xICM100010
    Inherits LORVAVEX.MINETRA.WinForms.MinetraMainMenuRibbonMDIForm

    'Form invalida a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xICM100010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.CHKBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPage2 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.CHKImpCPBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.CHKAuditaNETBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.CHKGuardataBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.CHKValidaNETBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPage3 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.DatosEmpresaBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ControlCatalogosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.CHKAuditaNETBarButtonItem, Me.CHKGuardataBarButtonItem, Me.CHKValidaNETBarButtonItem, Me.CHKImpCPBarButtonItem, Me.ControlCatalogosBarButtonItem, Me.DatosEmpresaBarButtonItem})
        Me.RibbonControl.MaxItemId = 55
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage3, Me.RibbonPage2})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(800, 143)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'MainDefaultLookAndFeel
        '
        Me.MainDefaultLookAndFeel.LookAndFeel.SkinName = "DevExpress Style"
        '
        'LargeImage
        '
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Documents New_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "Documents Timestamp_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Documents Check Out_32x32.png")
        Me.LargeImage.Images.SetKeyName(3, "Documents Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(4, "Documents Delete_32x32.png")
        Me.LargeImage.Images.SetKeyName(5, "Perspective Save Configuration_32x32.png")
        Me.LargeImage.Images.SetKeyName(6, "Group_32x32.png")
        Me.LargeImage.Images.SetKeyName(7, "Shipping 2.png")
        Me.LargeImage.Images.SetKeyName(8, "Software.png")
        Me.LargeImage.Images.SetKeyName(9, "Bank 2 Add_32x32.png")
        Me.LargeImage.Images.SetKeyName(10, "Building_32x32.png")
        Me.LargeImage.Images.SetKeyName(11, "Graphic-Design_32x32.png")
        Me.LargeImage.Images.SetKeyName(12, "Industrial_32x32.png")
        Me.LargeImage.Images.SetKeyName(13, "Industrial-2_32x32.png")
        Me.LargeImage.Images.SetKeyName(14, "Mathematics_32x32.png")
        Me.LargeImage.Images.SetKeyName(15, "Printing-and-Publishing_32x32.png")
        Me.LargeImage.Images.SetKeyName(16, "Security_32x32.png")
        Me.LargeImage.Images.SetKeyName(17, "Mail List.png")
        Me.LargeImage.Images.SetKeyName(18, "Logout.png")
        Me.LargeImage.Images.SetKeyName(19, "Check Book.png")
        Me.LargeImage.Images.SetKeyName(20, "confg_32.png")
        '
        'SmallImageStatus
        '
        Me.SmallImageStatus.ImageStream = CType(resources.GetObject("SmallImageStatus.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageStatus.Images.SetKeyName(0, "User 3_12x12.png")
        Me.SmallImageStatus.Images.SetKeyName(1, "Software.png")
        Me.SmallImageStatus.Images.SetKeyName(2, "Window.png")
        Me.SmallImageStatus.Images.SetKeyName(3, "Symbol New.png")
        Me.SmallImageStatus.Images.SetKeyName(4, "Symbol Information 2.png")
        Me.SmallImageStatus.Images.SetKeyName(5, "Email Edit 2.png")
        Me.SmallImageStatus.Images.SetKeyName(6, "Flag.png")
        '
        'XtraMinetraToolBar1
        '
        Me.XtraMinetraToolBar1.Location = New System.Drawing.Point(753, 143)
        Me.XtraMinetraToolBar1.Size = New System.Drawing.Size(47, 276)
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Procesos"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        '
        'CHKBarButtonItem
        '
        Me.CHKBarButtonItem.Name = "CHKBarButtonItem"
        '
        'RibbonPage2
        '
        Me.RibbonPage2.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup2})
        Me.RibbonPage2.Name = "RibbonPage2"
        Me.RibbonPage2.Text = "Procesos"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.CHKImpCPBarButtonItem)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "CHK"
        '
        'CHKImpCPBarButtonItem
        '
        Me.CHKImpCPBarButtonItem.Caption = "Verificacion de Tablas"
        Me.CHKImpCPBarButtonItem.Id = 52
        Me.CHKImpCPBarButtonItem.ImageOptions.LargeImageIndex = 7
        Me.CHKImpCPBarButtonItem.Name = "CHKImpCPBarButtonItem"
        '
        'CHKAuditaNETBarButtonItem
        '
        Me.CHKAuditaNETBarButtonItem.Caption = "Verificacion de Tablas AuditaNET"
        Me.CHKAuditaNETBarButtonItem.Id = 49
        Me.CHKAuditaNETBarButtonItem.ImageOptions.LargeImageIndex = 7
        Me.CHKAuditaNETBarButtonItem.Name = "CHKAuditaNETBarButtonItem"
        '
        'CHKGuardataBarButtonItem
        '
        Me.CHKGuardataBarButtonItem.Caption = "Verificacion de Tablas Guardata"
        Me.CHKGuardataBarButtonItem.Id = 50
        Me.CHKGuardataBarButtonItem.ImageOptions.DisabledLargeImageIndex = 7
        Me.CHKGuardataBarButtonItem.ImageOptions.LargeImageIndex = 7
        Me.CHKGuardataBarButtonItem.Name = "CHKGuardataBarButtonItem"
        '
        'CHKValidaNETBarButtonItem
        '
        Me.CHKValidaNETBarButtonItem.Caption = "Verificacion de Tablas ValidaNET"
        Me.CHKValidaNETBarButtonItem.Id = 51
        Me.CHKValidaNETBarButtonItem.ImageOptions.LargeImageIndex = 7
        Me.CHKValidaNETBarButtonItem.Name = "CHKValidaNETBarButtonItem"
        '
        'RibbonPage3
        '
        Me.RibbonPage3.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup3})
        Me.RibbonPage3.Name = "RibbonPage3"
        Me.RibbonPage3.Text = "Configuracion"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.DatosEmpresaBarButtonItem)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.ControlCatalogosBarButtonItem)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Configuracion Inicial"
        '
        'DatosEmpresaBarButtonItem
        '
        Me.DatosEmpresaBarButtonItem.Caption = "Datos de la Empresa"
        Me.DatosEmpresaBarButtonItem.Id = 54
        Me.DatosEmpresaBarButtonItem.ImageOptions.Image = CType(resources.GetObject("DatosEmpresaBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.DatosEmpresaBarButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("DatosEmpresaBarButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.DatosEmpresaBarButtonItem.Name = "DatosEmpresaBarButtonItem"
        '
        'ControlCatalogosBarButtonItem
        '
        Me.ControlCatalogosBarButtonItem.Caption = "Importar Catálogos"
        Me.ControlCatalogosBarButtonItem.Id = 53
        Me.ControlCatalogosBarButtonItem.ImageOptions.Image = CType(resources.GetObject("ControlCatalogosBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.ControlCatalogosBarButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("ControlCatalogosBarButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.ControlCatalogosBarButtonItem.Name = "ControlCatalogosBarButtonItem"
        '
        'xICM100010
        '
        Me.Appearance.Image = CType(resources.GetObject("xICM100010.Appearance.Image"), System.Drawing.Image)
        Me.Appearance.Options.UseImage = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.IconOptions.Icon = CType(resources.GetObject("xICM100010.IconOptions.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "xICM100010"
        Me.Text = "Form1"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents CHKBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage2 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Dim BarSubItem4 As Object
    Friend WithEvents CHKAuditaNETBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CHKGuardataBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CHKValidaNETBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents CHKImpCPBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ControlCatalogosBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DatosEmpresaBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage3 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
End Class
