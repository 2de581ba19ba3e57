<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MainForm
    Inherits LORVAVEX.MINETRA.WinForms.MinetraMainMenuRibbonMDIForm

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: the following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.ChangePasswordBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ProgramInfoBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExitBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.UserShortcutNavBarControl = New DevExpress.XtraNavBar.NavBarControl()
        Me.ShortcutNavBarGroup = New DevExpress.XtraNavBar.NavBarGroup()
        Me.RibbonPageNavBarGroup = New DevExpress.XtraNavBar.NavBarGroup()
        Me.AddShortcutNavBarItem = New DevExpress.XtraNavBar.NavBarItem()
        Me.MainNavBarItemContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuAddNavBarItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuConextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AbrirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BorrarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PropiedadesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainContextMenu = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.ConfigurationBarSubItem = New DevExpress.XtraBars.BarSubItem()
        Me.CtrL_Alertas1 = New LORVAVEX.MINETRA.WinForms.eBook.Controls.CTRL_Alertas()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserShortcutNavBarControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainNavBarItemContextMenuStrip.SuspendLayout()
        Me.MenuConextMenuStrip.SuspendLayout()
        CType(Me.MainContextMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonDropDownControl = Me.MainApplicationMenu
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.ChangePasswordBarButtonItem, Me.ProgramInfoBarButtonItem, Me.ExitBarButtonItem, Me.ConfigurationBarSubItem})
        Me.RibbonControl.MaxItemId = 57
        Me.RibbonControl.SetPopupContextMenu(Me.RibbonControl, Me.MainContextMenu)
        Me.RibbonControl.Size = New System.Drawing.Size(896, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'MainDefaultLookAndFeel
        '
        Me.MainDefaultLookAndFeel.LookAndFeel.SkinName = "McSkin"
        '
        'LargeImage
        '
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Options.ico")
        Me.LargeImage.Images.SetKeyName(1, "shield_key.ico")
        Me.LargeImage.Images.SetKeyName(2, "People.ico")
        Me.LargeImage.Images.SetKeyName(3, "ABCP.ico")
        Me.LargeImage.Images.SetKeyName(4, "Backup.ico")
        Me.LargeImage.Images.SetKeyName(5, "Bitacora.ico")
        Me.LargeImage.Images.SetKeyName(6, "Close.ico")
        Me.LargeImage.Images.SetKeyName(7, "Customize.ico")
        Me.LargeImage.Images.SetKeyName(8, "ChkNet.ico")
        Me.LargeImage.Images.SetKeyName(9, "auditoria.ico")
        Me.LargeImage.Images.SetKeyName(10, "calc.ico")
        Me.LargeImage.Images.SetKeyName(11, "cal2.ico")
        Me.LargeImage.Images.SetKeyName(12, "Historial.ico")
        Me.LargeImage.Images.SetKeyName(13, "Lock.ico")
        Me.LargeImage.Images.SetKeyName(14, "Calendar.ico")
        Me.LargeImage.Images.SetKeyName(15, "Logo.ico")
        Me.LargeImage.Images.SetKeyName(16, "Email.ico")
        Me.LargeImage.Images.SetKeyName(17, "permission.ico")
        Me.LargeImage.Images.SetKeyName(18, "Ribbon.ico")
        Me.LargeImage.Images.SetKeyName(19, "VerifSYS.ico")
        Me.LargeImage.Images.SetKeyName(20, "TasksPlans.ico")
        Me.LargeImage.Images.SetKeyName(21, "ShortcutKeys.ico")
        Me.LargeImage.Images.SetKeyName(22, "eBook.ico")
        Me.LargeImage.Images.SetKeyName(23, "shield2.ico")
        Me.LargeImage.Images.SetKeyName(24, "xSendEmail.ico")
        Me.LargeImage.Images.SetKeyName(25, "addfile.ico")
        Me.LargeImage.Images.SetKeyName(26, "ArchivosD.ico")
        Me.LargeImage.Images.SetKeyName(27, "MinetraGroup.ico")
        Me.LargeImage.Images.SetKeyName(28, "MinetraOption.ico")
        Me.LargeImage.Images.SetKeyName(29, "unknow.ico")
        Me.LargeImage.Images.SetKeyName(30, "MinetraSys.ico")
        Me.LargeImage.Images.SetKeyName(31, "productos.ico")
        '
        'SmallImageStatus
        '
        Me.SmallImageStatus.ImageStream = CType(resources.GetObject("SmallImageStatus.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageStatus.Images.SetKeyName(0, "Millonesbmp.ico")
        Me.SmallImageStatus.Images.SetKeyName(1, "ChkNet.ico")
        Me.SmallImageStatus.Images.SetKeyName(2, "abcp16.ico")
        Me.SmallImageStatus.Images.SetKeyName(3, "historial16.ico")
        Me.SmallImageStatus.Images.SetKeyName(4, "bitacora16.ico")
        Me.SmallImageStatus.Images.SetKeyName(5, "backup16.ico")
        Me.SmallImageStatus.Images.SetKeyName(6, "Close.ico")
        Me.SmallImageStatus.Images.SetKeyName(7, "ArchivosD.ico")
        Me.SmallImageStatus.Images.SetKeyName(8, "MinetraGroup.ico")
        Me.SmallImageStatus.Images.SetKeyName(9, "MinetraOption.ico")
        Me.SmallImageStatus.Images.SetKeyName(10, "unknow.ico")
        Me.SmallImageStatus.Images.SetKeyName(11, "MinetraSys.ico")
        Me.SmallImageStatus.Images.SetKeyName(12, "productos.ico")
        '
        'XtraMinetraToolBar1
        '
        Me.XtraMinetraToolBar1.Location = New System.Drawing.Point(849, 49)
        Me.XtraMinetraToolBar1.Size = New System.Drawing.Size(47, 340)
        '
        'MainApplicationMenu
        '
        Me.MainApplicationMenu.ItemLinks.Add(Me.ChangePasswordBarButtonItem)
        '
        'ChangePasswordBarButtonItem
        '
        Me.ChangePasswordBarButtonItem.Caption = "Cambio Contraseña"
        Me.ChangePasswordBarButtonItem.Description = "Cambia la contraseña del usuario actual"
        Me.ChangePasswordBarButtonItem.Id = 49
        Me.ChangePasswordBarButtonItem.LargeImageIndex = 24
        Me.ChangePasswordBarButtonItem.Name = "ChangePasswordBarButtonItem"
        '
        'ProgramInfoBarButtonItem
        '
        Me.ProgramInfoBarButtonItem.Caption = "Acerca de Estuder"
        Me.ProgramInfoBarButtonItem.Description = "Datos de la versión de Estuder"
        Me.ProgramInfoBarButtonItem.Id = 50
        Me.ProgramInfoBarButtonItem.LargeImageIndex = 22
        Me.ProgramInfoBarButtonItem.Name = "ProgramInfoBarButtonItem"
        '
        'ExitBarButtonItem
        '
        Me.ExitBarButtonItem.Caption = "Salir de Estuder"
        Me.ExitBarButtonItem.Description = "Cierra la aplicación Estuder"
        Me.ExitBarButtonItem.Id = 51
        Me.ExitBarButtonItem.LargeImageIndex = 18
        Me.ExitBarButtonItem.Name = "ExitBarButtonItem"
        '
        'UserShortcutNavBarControl
        '
        Me.UserShortcutNavBarControl.ActiveGroup = Me.ShortcutNavBarGroup
        Me.UserShortcutNavBarControl.ContentButtonHint = Nothing
        Me.UserShortcutNavBarControl.Dock = System.Windows.Forms.DockStyle.Left
        Me.UserShortcutNavBarControl.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.ShortcutNavBarGroup, Me.RibbonPageNavBarGroup})
        Me.UserShortcutNavBarControl.Items.AddRange(New DevExpress.XtraNavBar.NavBarItem() {Me.AddShortcutNavBarItem})
        Me.UserShortcutNavBarControl.LargeImages = Me.LargeImage
        Me.UserShortcutNavBarControl.Location = New System.Drawing.Point(0, 49)
        Me.UserShortcutNavBarControl.Name = "UserShortcutNavBarControl"
        Me.UserShortcutNavBarControl.OptionsNavPane.ExpandButtonMode = DevExpress.Utils.Controls.ExpandButtonMode.Inverted
        Me.UserShortcutNavBarControl.OptionsNavPane.ExpandedWidth = 140
        Me.UserShortcutNavBarControl.OptionsNavPane.NavPaneState = DevExpress.XtraNavBar.NavPaneState.Collapsed
        Me.UserShortcutNavBarControl.PaintStyleKind = DevExpress.XtraNavBar.NavBarViewKind.NavigationPane
        Me.UserShortcutNavBarControl.Size = New System.Drawing.Size(35, 340)
        Me.UserShortcutNavBarControl.SmallImages = Me.SmallImageStatus
        Me.UserShortcutNavBarControl.TabIndex = 11
        Me.UserShortcutNavBarControl.Text = "Accesos Directos de Usuario"
        '
        'ShortcutNavBarGroup
        '
        Me.ShortcutNavBarGroup.Caption = "Accesos Directos de Usuario"
        Me.ShortcutNavBarGroup.Expanded = True
        Me.ShortcutNavBarGroup.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.SmallIconsList
        Me.ShortcutNavBarGroup.LargeImageIndex = 26
        Me.ShortcutNavBarGroup.Name = "ShortcutNavBarGroup"
        Me.ShortcutNavBarGroup.SmallImageIndex = 7
        '
        'RibbonPageNavBarGroup
        '
        Me.RibbonPageNavBarGroup.Caption = "Páginas de Ribbon"
        Me.RibbonPageNavBarGroup.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.SmallIconsList
        Me.RibbonPageNavBarGroup.Hint = "Páginas del Menú de Estuder"
        Me.RibbonPageNavBarGroup.ItemLinks.AddRange(New DevExpress.XtraNavBar.NavBarItemLink() {New DevExpress.XtraNavBar.NavBarItemLink(Me.AddShortcutNavBarItem)})
        Me.RibbonPageNavBarGroup.LargeImageIndex = 27
        Me.RibbonPageNavBarGroup.Name = "RibbonPageNavBarGroup"
        Me.RibbonPageNavBarGroup.SmallImageIndex = 8
        '
        'AddShortcutNavBarItem
        '
        Me.AddShortcutNavBarItem.Caption = "Nuevo Acceso Directo"
        Me.AddShortcutNavBarItem.Hint = "Agrega un nuevo acceso directo"
        Me.AddShortcutNavBarItem.LargeImageIndex = 28
        Me.AddShortcutNavBarItem.Name = "AddShortcutNavBarItem"
        Me.AddShortcutNavBarItem.SmallImageIndex = 9
        '
        'MainNavBarItemContextMenuStrip
        '
        Me.MainNavBarItemContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuAddNavBarItem})
        Me.MainNavBarItemContextMenuStrip.Name = "MainNavBarItemContextMenuStrip"
        Me.MainNavBarItemContextMenuStrip.Size = New System.Drawing.Size(192, 26)
        '
        'MenuAddNavBarItem
        '
        Me.MenuAddNavBarItem.Name = "MenuAddNavBarItem"
        Me.MenuAddNavBarItem.Size = New System.Drawing.Size(191, 22)
        Me.MenuAddNavBarItem.Text = "Nuevo acceso directo"
        '
        'MenuConextMenuStrip
        '
        Me.MenuConextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AbrirToolStripMenuItem, Me.BorrarToolStripMenuItem, Me.ToolStripSeparator1, Me.PropiedadesToolStripMenuItem})
        Me.MenuConextMenuStrip.Name = "MenuConextMenuStrip"
        Me.MenuConextMenuStrip.Size = New System.Drawing.Size(140, 76)
        '
        'AbrirToolStripMenuItem
        '
        Me.AbrirToolStripMenuItem.Name = "AbrirToolStripMenuItem"
        Me.AbrirToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.AbrirToolStripMenuItem.Text = "Opciones"
        '
        'BorrarToolStripMenuItem
        '
        Me.BorrarToolStripMenuItem.Name = "BorrarToolStripMenuItem"
        Me.BorrarToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.BorrarToolStripMenuItem.Text = "Borrar"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(136, 6)
        '
        'PropiedadesToolStripMenuItem
        '
        Me.PropiedadesToolStripMenuItem.Name = "PropiedadesToolStripMenuItem"
        Me.PropiedadesToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.PropiedadesToolStripMenuItem.Text = "Propiedades"
        '
        'MainContextMenu
        '
        Me.MainContextMenu.ItemLinks.Add(Me.ExitBarButtonItem)
        Me.MainContextMenu.Name = "MainContextMenu"
        Me.MainContextMenu.Ribbon = Me.RibbonControl
        '
        'ConfigurationBarSubItem
        '
        Me.ConfigurationBarSubItem.Caption = "Configuración"
        Me.ConfigurationBarSubItem.Id = 54
        Me.ConfigurationBarSubItem.ImageIndex = 11
        Me.ConfigurationBarSubItem.LargeImageIndex = 25
        Me.ConfigurationBarSubItem.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.ChangePasswordBarButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.ProgramInfoBarButtonItem)})
        Me.ConfigurationBarSubItem.Name = "ConfigurationBarSubItem"
        '
        'CtrL_Alertas1
        '
        Me.CtrL_Alertas1.Alertas = Nothing
        Me.CtrL_Alertas1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtrL_Alertas1.Location = New System.Drawing.Point(607, 207)
        Me.CtrL_Alertas1.Name = "CtrL_Alertas1"
        Me.CtrL_Alertas1.Size = New System.Drawing.Size(242, 153)
        Me.CtrL_Alertas1.TabIndex = 12
        Me.CtrL_Alertas1.Visible = False
        '
        'MainForm
        '
        Me.Appearance.Image = CType(resources.GetObject("ca.Appearance.Image"), System.Drawing.Image)
        Me.Appearance.Options.UseImage = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(896, 420)
        Me.Controls.Add(Me.CtrL_Alertas1)
        Me.Controls.Add(Me.UserShortcutNavBarControl)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "MainForm"
        Me.Text = "Estuder"
        Me.Controls.SetChildIndex(Me.RibbonControl, 0)
        Me.Controls.SetChildIndex(Me.XtraMinetraToolBar1, 0)
        Me.Controls.SetChildIndex(Me.UserShortcutNavBarControl, 0)
        Me.Controls.SetChildIndex(Me.CtrL_Alertas1, 0)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MainApplicationMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserShortcutNavBarControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainNavBarItemContextMenuStrip.ResumeLayout(False)
        Me.MenuConextMenuStrip.ResumeLayout(False)
        CType(Me.MainContextMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ChangePasswordBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ProgramInfoBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ExitBarButtonItem As DevExpress.XtraBars.BarButtonItem

    Friend WithEvents UserShortcutNavBarControl As DevExpress.XtraNavBar.NavBarControl
    Friend WithEvents ShortcutNavBarGroup As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents RibbonPageNavBarGroup As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents AddShortcutNavBarItem As DevExpress.XtraNavBar.NavBarItem

    Friend WithEvents MainNavBarItemContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuAddNavBarItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuConextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AbrirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BorrarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PropiedadesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainContextMenu As DevExpress.XtraBars.PopupMenu
    Friend WithEvents ConfigurationBarSubItem As DevExpress.XtraBars.BarSubItem
    Friend WithEvents CtrL_Alertas1 As LORVAVEX.MINETRA.WinForms.eBook.Controls.CTRL_Alertas

End Class
