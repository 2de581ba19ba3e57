' Arguments of the completed events that XmlWriterClient raises.

Public Class BooleanCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' The values the asynchronous call returned; element 0 is the service's return value.
    ''' </summary>
    Private ReadOnly results() As Object

    Public Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    ''' <summary>The service's return value; throws if the call failed or was cancelled.</summary>
    Public ReadOnly Property Result() As Boolean
        Get
            ' Throws the call's error wrapped in a TargetInvocationException, or an
            ' InvalidOperationException when cancelled, rather than returning False.
            Me.RaiseExceptionIfNecessary()
            ' Nothing at index 0 converts to False; an empty array throws
            ' IndexOutOfRangeException.
            Return CType(Me.results(0), Boolean)
        End Get
    End Property
End Class

''' <summary>
''' Adds nothing to its base; it gives each operation's handler its own argument type. This and the
''' next three subclasses follow the same pattern.
''' </summary>
Public Class EscribeXmlCompletedEventArgs
    Inherits BooleanCompletedEventArgs

    Public Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public Class EscribeXmlTempCompletedEventArgs
    Inherits BooleanCompletedEventArgs

    Public Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public Class ExisteRptCompletedEventArgs
    Inherits BooleanCompletedEventArgs

    Public Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public Class BorraXmlTempCompletedEventArgs
    Inherits BooleanCompletedEventArgs

    Public Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

''' <summary>
''' Same shape as BooleanCompletedEventArgs but for the String result that GetTemp returns.
''' </summary>
Public Class StringCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private ReadOnly results() As Object

    Public Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    ''' <summary>The service's return value; throws if the call failed or was cancelled.</summary>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            ' Nothing at index 0 stays Nothing.
            Return CType(Me.results(0), String)
        End Get
    End Property
End Class
