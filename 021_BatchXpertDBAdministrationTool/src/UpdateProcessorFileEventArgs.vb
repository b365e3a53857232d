Imports SeldaRio.BatchXpert.Filesystem

''' <summary>
''' The script file a processor event is about, and after processing whether it succeeded or the
''' exception it failed with.
''' </summary>
Public Class UpdateProcessorFileEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Set only by the constructors; the property has no setter, so it is fixed once the object is
    ''' built.
    ''' </summary>
    Private _ScriptFile As BxSQLUpdate.ScriptFile
    Public ReadOnly Property ScriptFile() As BxSQLUpdate.ScriptFile
        Get
            Return _ScriptFile
        End Get
    End Property

    ''' <summary>
    ''' Stays False unless the second constructor is given True.
    ''' </summary>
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

    ''' <summary>
    ''' For the event raised before a file is processed: Successfull is False and Exception is
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal scriptFile As BxSQLUpdate.ScriptFile)
        _ScriptFile = scriptFile
    End Sub

    ''' <summary>
    ''' For the outcome of a file that finished without an exception object; Exception stays
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal scriptFile As BxSQLUpdate.ScriptFile, ByVal successfull As Boolean)
        _ScriptFile = scriptFile
        _Successfull = successfull
    End Sub

    ''' <summary>
    ''' For a failed file: the exception is kept and Successfull is set to False.
    ''' </summary>
    Public Sub New(ByVal scriptFile As BxSQLUpdate.ScriptFile, ByVal exception As Exception)
        _ScriptFile = scriptFile
        _Exception = exception
        _Successfull = False
    End Sub
End Class
