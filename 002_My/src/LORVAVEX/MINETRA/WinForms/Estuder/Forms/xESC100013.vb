Namespace LORVAVEX.MINETRA.WinForms.Estuder.Forms

    ''' <summary>
    ''' Menu configuration (F12): the grid dialog over TBL_MENU.
    ''' </summary>
    Public Class xESC100013
        Inherits TableEditorForm

        Public Sub New()
            MyBase.New("TBL_MENU", "Configuración de menú")
        End Sub

    End Class

End Namespace
