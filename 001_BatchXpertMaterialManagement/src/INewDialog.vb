''' <summary>
''' Contract for view models that open a dialog to create a new item.
''' </summary>
Public Interface INewDialog
    Sub NewDialog()
End Interface
