''' <summary>
''' Contract for objects that remove themselves through a parameterless Delete call.
''' </summary>
Public Interface IDeleteable
    Sub Delete()
End Interface
