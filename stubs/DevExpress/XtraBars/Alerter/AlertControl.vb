' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Namespace DevExpress.XtraBars.Alerter

    Public Delegate Sub AlertClickEventHandler(sender As Object, e As AlertClickEventArgs)

    Public Class AlertInfo
        Public Sub New(caption As String, text As String)
            Me.Caption = caption
            Me.Text = text
        End Sub

        Public Property Caption As String
        Public Property Text As String
        Public Property Tag As Object
    End Class

    Public Class AlertClickEventArgs
        Inherits EventArgs

        Public Sub New(info As AlertInfo)
            Me.Info = info
        End Sub

        Public ReadOnly Property Info As AlertInfo
    End Class

    ''' <summary>Buttons shown on alerts; none are shown by this stand-in.</summary>
    Public Class AlertButtonCollection
        Inherits Collection(Of Object)
    End Class

    ''' <summary>Pops up small windows near the bottom right of a form; each closes by itself after
    ''' a few seconds. Clicking one raises AlertClick.</summary>
    Public Class AlertControl
        Inherits Component

        ''' <summary>
        ''' Fixed at six seconds in this stub; the real DevExpress AlertControl lets the display
        ''' time be set through its AutoFormDelay property.
        ''' </summary>
        Friend Const ShowMilliseconds As Integer = 6000

        Private ReadOnly _open As New List(Of AlertWindow)

        Public Event AlertClick As AlertClickEventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property Buttons As New AlertButtonCollection()

        Public Sub Show(owner As Form, info As AlertInfo)
            Dim window As New AlertWindow(Me, info)
            Dim area As Rectangle
            If owner IsNot Nothing AndAlso owner.Visible Then
                area = owner.RectangleToScreen(owner.ClientRectangle)
            Else
                area = Screen.PrimaryScreen.WorkingArea
            End If
            Dim offset = (_open.Count Mod 5) * (window.Height + 4)
            window.Location = New Point(area.Right - window.Width - 8, area.Bottom - window.Height - 8 - offset)
            _open.Add(window)
            If owner IsNot Nothing AndAlso owner.Visible Then
                window.Show(owner)
            Else
                window.Show()
            End If
        End Sub

        Friend Sub OnWindowClicked(window As AlertWindow)
            RaiseEvent AlertClick(Me, New AlertClickEventArgs(window.Info))
        End Sub

        Friend Sub OnWindowClosed(window As AlertWindow)
            _open.Remove(window)
        End Sub
    End Class

    ''' <summary>One popped-up alert: caption and text on a borderless window above the program's windows.</summary>
    Public Class AlertWindow
        Inherits Form

        Private ReadOnly _control As AlertControl
        Private ReadOnly _timer As New Timer()

        Friend Sub New(control As AlertControl, info As AlertInfo)
            _control = control
            Me.Info = info
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            TopMost = True
            StartPosition = FormStartPosition.Manual
            Size = New Size(280, 90)
            BackColor = SystemColors.Info
            Padding = New Padding(8)

            Dim textLabel As New Label With {.Text = info.Text, .Dock = DockStyle.Fill, .ForeColor = SystemColors.InfoText}
            Dim captionLabel As New Label With {.Text = info.Caption, .Dock = DockStyle.Top, .Height = 22,
                .Font = New Font(Font, FontStyle.Bold), .ForeColor = SystemColors.InfoText}
            Controls.Add(textLabel)
            Controls.Add(captionLabel)
            AddHandler textLabel.Click, Sub(s, e) PerformClick()
            AddHandler captionLabel.Click, Sub(s, e) PerformClick()

            _timer.Interval = AlertControl.ShowMilliseconds
            AddHandler _timer.Tick, Sub(s, e) Close()
        End Sub

        Public ReadOnly Property Info As AlertInfo

        ''' <summary>Clicks the alert as a user would: raises AlertClick and closes the window.</summary>
        Public Sub PerformClick()
            If IsDisposed Then Return
            _control.OnWindowClicked(Me)
            Close()
        End Sub

        Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            _timer.Start()
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            PerformClick()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.WindowFrame, ButtonBorderStyle.Solid)
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            _timer.Stop()
            _control.OnWindowClosed(Me)
            MyBase.OnFormClosed(e)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
