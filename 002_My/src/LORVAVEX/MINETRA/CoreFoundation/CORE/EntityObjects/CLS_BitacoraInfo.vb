Namespace LORVAVEX.MINETRA.CoreFoundation.CORE.EntityObjects

    ''' <summary>
    ''' Kinds of entries of the log (TBL_BITACORA.Tipo holds the number).
    ''' </summary>
    Public Class CLS_BitacoraInfo

        Public Enum eType
            Inicio = 1
            Desconexion = 2
            Movimiento_Menu = 3
            Configuracion_General = 4
            [Error] = 5
        End Enum

    End Class

End Namespace
