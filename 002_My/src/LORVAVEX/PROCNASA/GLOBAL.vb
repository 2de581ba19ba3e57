Namespace LORVAVEX.PROCNASA

    ''' <summary>
    ''' The configuration and the signed-in user of the running program. Startup fills both.
    ''' </summary>
    Public Module [GLOBAL]

        Public CONFIG As BusinessLayer.CLS_Config99
        Public gUsuario As Classes.CLS_USUARIO

    End Module

End Namespace
