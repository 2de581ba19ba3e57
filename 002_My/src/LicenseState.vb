''' <summary>
''' Licence values kept while the program runs. Startup fills them from the licence checks.
''' </summary>
Public NotInheritable Class LicenseState

    Public Shared CLAVE_SERIE As String = String.Empty
    Public Shared CLAVE_SISTEMA As String = String.Empty
    Public Shared ES_LIBRERIA As String = String.Empty
    ''' <summary>
    ''' When True, UserSession.RecognizeUser starts the session even if another terminal holds it.
    ''' </summary>
    Public Shared iniSesion As Boolean

End Class
