''' <summary>
''' Reports how an upload ended. The parameterless constructor marks success. The exception
''' constructor marks failure and keeps the exception, which stays Nothing on success.
''' </summary>
Public Class UploaderEndedEventArgs
    Inherits EventArgs

    Private _Successfull As Boolean = False
    Public ReadOnly Property Successfull() As Boolean
        Get
            Return _Successfull
        End Get
    End Property

    Private _Exception As Exception
    Public ReadOnly Property Exception() As Exception
        Get
            Return _Exception
        End Get
    End Property


    Public Sub New()
        _Successfull = True
    End Sub

    Public Sub New(ByVal exception As Exception)
        _Exception = exception
        _Successfull = False
    End Sub

End Class
