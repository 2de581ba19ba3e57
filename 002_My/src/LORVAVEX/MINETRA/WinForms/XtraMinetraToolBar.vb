Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>
    ''' The toolbar on the right of the main window. Its products button opens the product
    ''' management form and raises ProductsFormClosed when that form closes.
    ''' </summary>
    Public Class XtraMinetraToolBar
        Inherits UserControl

        Private WithEvents ProductsButton As Button
        Private ProductsToolTip As ToolTip

        Public Event ProductsFormClosed()

        Public Sub New()
            Me.ProductsButton = New Button With {.Name = "ProductsButton", .Text = "Prod.", .Dock = DockStyle.Top, .Height = 40}
            Me.ProductsToolTip = New ToolTip()
            Me.ProductsToolTip.SetToolTip(Me.ProductsButton, "Administración de productos")
            Me.Controls.Add(Me.ProductsButton)
            Me.Size = New Size(47, 340)
        End Sub

        Private Sub ProductsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ProductsButton.Click
            Try
                Call New Global.LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet().ExecuteSatelliteManagmentForm()
                RaiseEvent ProductsFormClosed()
            Catch ex As Exception
                MessageBox.Show(String.Format("No se pudo abrir la administración de productos: {0}", ex.Message))
            End Try
        End Sub

    End Class

End Namespace
