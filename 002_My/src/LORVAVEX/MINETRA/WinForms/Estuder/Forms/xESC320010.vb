Namespace LORVAVEX.MINETRA.WinForms.Estuder.Forms

    ''' <summary>
    ''' Configuration wizard form. The main window only creates it when the client has no name.
    ''' </summary>
    Public Class xESC320010
        Inherits Form
    End Class

End Namespace
