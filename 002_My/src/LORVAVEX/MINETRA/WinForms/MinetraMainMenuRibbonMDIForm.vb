Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>
    ''' Base of the main window: an MDI container with the ribbon, its application menu and status
    ''' bar, the image collections, the alert control and the right-hand toolbar. The controls are
    ''' built here in code, so a derived form's InitializeComponent finds them all created.
    ''' </summary>
    Public Class MinetraMainMenuRibbonMDIForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm

        Private baseComponents As System.ComponentModel.IContainer
        Private WithEvents ClockTimer As System.Windows.Forms.Timer
        Private c_alert_control As eBook.Controls.CTRL_Alertas

        ''' <summary>
        ''' Event guard of the derived form: a handler that finds it False returns without acting.
        ''' </summary>
        Protected bEnableEvents As Boolean = True

        ''' <summary>Raised when the user clicks the alert indicator of the status bar.</summary>
        Public Event ActivateControl()

        Friend WithEvents RibbonControl As DevExpress.XtraBars.Ribbon.RibbonControl
        Friend WithEvents MainApplicationMenu As DevExpress.XtraBars.Ribbon.ApplicationMenu
        Friend WithEvents MainDefaultLookAndFeel As DevExpress.LookAndFeel.DefaultLookAndFeel
        Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
        Friend WithEvents SmallImageStatus As DevExpress.Utils.ImageCollection
        Friend WithEvents MainAlertControl As DevExpress.XtraBars.Alerter.AlertControl
        Friend WithEvents XtraMinetraToolBar1 As XtraMinetraToolBar
        Friend WithEvents blblForma As DevExpress.XtraBars.BarStaticItem
        Friend WithEvents blblVersion As DevExpress.XtraBars.BarStaticItem
        Friend WithEvents blblUsuario As DevExpress.XtraBars.BarStaticItem
        Friend WithEvents blblProyecto As DevExpress.XtraBars.BarStaticItem
        Friend WithEvents ProgramMessageBarStaticItem As DevExpress.XtraBars.BarStaticItem
        Friend WithEvents MailboxBarStaticItem As DevExpress.XtraBars.BarStaticItem
        Friend WithEvents FlagsBarStaticItem As DevExpress.XtraBars.BarStaticItem
        Friend WithEvents ProgressBarEditItem As DevExpress.XtraBars.BarEditItem
        Friend WithEvents AlertBarStaticItem As DevExpress.XtraBars.BarStaticItem
        Friend WithEvents ActualTimeBarStaticItem As DevExpress.XtraBars.BarStaticItem

        Public Sub New()
            Me.baseComponents = New System.ComponentModel.Container
            Me.RibbonControl = New DevExpress.XtraBars.Ribbon.RibbonControl()
            Me.MainApplicationMenu = New DevExpress.XtraBars.Ribbon.ApplicationMenu(Me.baseComponents)
            Me.MainDefaultLookAndFeel = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.baseComponents)
            Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.baseComponents)
            Me.SmallImageStatus = New DevExpress.Utils.ImageCollection(Me.baseComponents)
            Me.MainAlertControl = New DevExpress.XtraBars.Alerter.AlertControl(Me.baseComponents)
            Me.XtraMinetraToolBar1 = New XtraMinetraToolBar()
            Me.ClockTimer = New System.Windows.Forms.Timer(Me.baseComponents)

            Me.blblForma = New DevExpress.XtraBars.BarStaticItem With {.Name = "blblForma"}
            Me.blblVersion = New DevExpress.XtraBars.BarStaticItem With {.Name = "blblVersion"}
            Me.blblUsuario = New DevExpress.XtraBars.BarStaticItem With {.Name = "blblUsuario"}
            Me.blblProyecto = New DevExpress.XtraBars.BarStaticItem With {.Name = "blblProyecto"}
            Me.ProgramMessageBarStaticItem = New DevExpress.XtraBars.BarStaticItem With {.Name = "ProgramMessageBarStaticItem"}
            Me.MailboxBarStaticItem = New DevExpress.XtraBars.BarStaticItem With {.Name = "MailboxBarStaticItem"}
            Me.FlagsBarStaticItem = New DevExpress.XtraBars.BarStaticItem With {.Name = "FlagsBarStaticItem"}
            Me.ProgressBarEditItem = New DevExpress.XtraBars.BarEditItem With {.Name = "ProgressBarEditItem", .Caption = "Procesando ...", .Visibility = DevExpress.XtraBars.BarItemVisibility.Never}
            Me.AlertBarStaticItem = New DevExpress.XtraBars.BarStaticItem With {.Name = "AlertBarStaticItem", .Caption = "Alertas pendientes", .Visibility = DevExpress.XtraBars.BarItemVisibility.Never}
            Me.ActualTimeBarStaticItem = New DevExpress.XtraBars.BarStaticItem With {.Name = "ActualTimeBarStaticItem", .Caption = Now.ToString("t")}

            Me.SuspendLayout()
            Me.IsMdiContainer = True
            Me.KeyPreview = True

            Me.RibbonControl.Name = "RibbonControl"
            Me.RibbonControl.ApplicationButtonDropDownControl = Me.MainApplicationMenu
            Me.RibbonControl.LargeImages = Me.LargeImage
            Me.RibbonControl.Images = Me.SmallImageStatus
            Dim statusItems As DevExpress.XtraBars.BarItem() = {Me.blblForma, Me.blblVersion, Me.blblUsuario, Me.blblProyecto,
                Me.ProgramMessageBarStaticItem, Me.MailboxBarStaticItem, Me.FlagsBarStaticItem, Me.ProgressBarEditItem,
                Me.AlertBarStaticItem, Me.ActualTimeBarStaticItem}
            Me.RibbonControl.Items.AddRange(statusItems)
            For Each item As DevExpress.XtraBars.BarItem In statusItems
                Me.RibbonControl.StatusBar.ItemLinks.Add(item)
            Next

            Me.XtraMinetraToolBar1.Name = "XtraMinetraToolBar1"
            Me.XtraMinetraToolBar1.Dock = DockStyle.Right

            Me.Controls.Add(Me.XtraMinetraToolBar1)
            Me.Controls.Add(Me.RibbonControl)

            Me.ClockTimer.Interval = 30000
            Me.ClockTimer.Enabled = True
            Me.ResumeLayout(False)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Me.baseComponents IsNot Nothing Then
                Me.baseComponents.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' The alert panel of the derived form. ActivateButtons reads its alerts.
        ''' </summary>
        Public Property AlertControl As eBook.Controls.CTRL_Alertas
            Get
                Return Me.c_alert_control
            End Get
            Set(ByVal value As eBook.Controls.CTRL_Alertas)
                Me.c_alert_control = value
            End Set
        End Property

        ''' <summary>
        ''' User and project are shown before the derived form's Load runs.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Try
                RecognizeUser()
            Catch ex As Exception
                MessageBox.Show(String.Format("Ha ocurrido el siguiente error al mostrar los datos del usuario: {0}", ex.Message))
            End Try
            MyBase.OnLoad(e)
        End Sub

        Public Sub SetProgramMessage(ByVal text As String)
            Me.ProgramMessageBarStaticItem.Caption = text
        End Sub

        ''' <summary>
        ''' Applies the configuration now in CONFIG to the window: the connection-string copies that
        ''' the other classes read, and the project shown in the status bar. The file is not read
        ''' again: ChangeToProject calls this right after putting the new project's configuration in
        ''' CONFIG and before saving it, so a Read here would bring back the project being left.
        ''' </summary>
        Public Sub ReloadConfiguration()
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            RecognizeUser()
        End Sub

        ''' <summary>
        ''' Shows the signed-in user, the project and the program version in the status bar.
        ''' </summary>
        Public Sub RecognizeUser()
            If LORVAVEX.PROCNASA.GLOBAL.gUsuario IsNot Nothing Then
                Me.blblUsuario.Caption = String.Format("Usuario: {0}", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Nombre)
            End If
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing Then
                Me.blblProyecto.Caption = String.Format("Proyecto: {0}", LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectName)
            End If
            Me.blblVersion.Caption = String.Format("Versión: {0}", Application.ProductVersion)
        End Sub

        ''' <summary>
        ''' The image of the client configuration becomes the background of the MDI area. Without
        ''' one the area has no image.
        ''' </summary>
        Public Sub GetCenterPanelImage()
            Dim config_info = New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig()
            Dim image As System.Drawing.Image = Nothing
            If config_info IsNot Nothing AndAlso config_info.Imagen IsNot Nothing AndAlso config_info.Imagen.Length > 0 Then
                image = System.Drawing.Image.FromStream(New IO.MemoryStream(config_info.Imagen))
            End If
            Me.Appearance.Image = image
            Me.Appearance.Options.UseImage = True
        End Sub

        ''' <summary>
        ''' Called when the alert panel finishes an action. With no alerts left, the panel and the
        ''' status bar indicator are hidden.
        ''' </summary>
        Public Sub ActivateButtons()
            If Me.c_alert_control Is Nothing Then
                Return
            End If
            If Me.c_alert_control.Alertas Is Nothing OrElse Me.c_alert_control.Alertas.Count = 0 Then
                Me.c_alert_control.controlIsVisible = False
                Me.c_alert_control.Visible = False
                Me.AlertBarStaticItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            End If
        End Sub

        Private Sub AlertBarStaticItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AlertBarStaticItem.ItemClick
            RaiseEvent ActivateControl()
        End Sub

        Private Sub ClockTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ClockTimer.Tick
            Me.ActualTimeBarStaticItem.Caption = Now.ToString("t")
        End Sub

    End Class

End Namespace
