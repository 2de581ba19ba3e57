Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>
    ''' Wait screen shown while the program starts; lblInfo tells the step in progress.
    ''' </summary>
    Public Class SP100011
        Inherits Form

        Friend lblInfo As Label

        Public Sub New()
            ' The step text is shown in a strip docked to the bottom.
            Me.lblInfo = New Label With {.Name = "lblInfo", .Dock = DockStyle.Bottom, .Height = 30, .TextAlign = ContentAlignment.MiddleCenter}
            Dim lblTitle As New Label With {.Text = "Estuder", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
                .Font = New Font(Me.Font.FontFamily, 20, FontStyle.Bold)}
            Me.Controls.Add(lblTitle)
            ' lblInfo is added after the title, so it docks first and the Fill title takes the
            ' space above it.
            Me.Controls.Add(Me.lblInfo)
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            ' Without a control box the user cannot close the screen, so whoever shows it must
            ' close it.
            Me.ControlBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ClientSize = New Size(400, 140)
        End Sub

    End Class

End Namespace
