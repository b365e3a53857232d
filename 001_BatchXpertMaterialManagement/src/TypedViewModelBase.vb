Option Explicit On
Option Strict On
''' <summary>
''' the TypedViewModelBase contains helpful functions and
''' properties for ViewModels. The derived types will abstract the ViewModelBase
''' auto-properties ans function for direct modification of the ViewModels concrete Model specified by the generick Types.
''' </summary>
''' <typeparam name="ModelType">
''' Generick Type for Auto-Properties and functions
''' representing the Type of the underlying Data or Control
''' </typeparam>
Public MustInherit Class TypedViewModelBase(Of ModelType)
    Inherits ViewModelBase

    ''' <summary>
    ''' Auto-Property containing the Typed Model of the ViewModel
    ''' </summary>
    Public ReadOnly Property TypedModel As ModelType
        Get
            ' Casts the stored Model back to ModelType. If Model was replaced by an object of
            ' another type, this throws InvalidCastException.
            Return CType(Me.Model, ModelType)
        End Get
    End Property

    ''' <summary>
    ''' Creates an Instance of TypedViewModelBase(Of ModelType)
    ''' </summary>
    ''' <param name="Model">Model used in this ViewModel</param>
    Public Sub New(Model As ModelType)
        MyBase.New(CObj(Model))
    End Sub

    ''' <summary>
    ''' Write the Text for the ViewModel
    ''' </summary>
    ''' <returns>The Text in the UI Language defined by the MaterialConfig</returns>
    Public Overrides Function ToString() As String
        ' No language logic here. Derived types such as MaterialConfigViewModelBase override this
        ' to choose the text column for the configured language.
        Return MyBase.ToString
    End Function
End Class
