Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports System.ComponentModel

''' <summary>
''' Base for one trend series: a program in a batch area plus a time and batch filter. Subclasses
''' implement GetValues to query the data points through the loader's connections.
''' </summary>
Public MustInherit Class BDETrendItemBase : Implements System.ComponentModel.INotifyPropertyChanged
    Public MustOverride Function GetValues(BDETrendItemLoader As BDETrendItemLoader) As List(Of BDETrendValue)

    Protected Sub New()
        Filter = New BDETrendItemFilter
    End Sub


    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
            OnPropertyChanged("Name")
        End Set
    End Property
    Private _Name As String = ""

    ''' <summary>
    ''' Replacing the filter raises no PropertyChanged.
    ''' </summary>
    Public Property Filter As BDETrendItemFilter
        Get
            Return _Filter
        End Get
        Set(value As BDETrendItemFilter)
            _Filter = value
        End Set
    End Property
    Private _Filter As BDETrendItemFilter

    ''' <summary>
    ''' Changing ProgramNo drops the cached Recipe, so the next read of Recipe fetches the one that
    ''' matches.
    ''' </summary>
    Public Property ProgramNo As Integer
        Get
            Return _ProgramNo
        End Get
        Set(value As Integer)
            _ProgramNo = value
            _Recipe = Nothing
            OnPropertyChanged("ProgramNo")
        End Set
    End Property
    Private _ProgramNo As Integer

        ''' <summary>
        ''' Changing BatchAreaNo drops the cached BatchArea, so the next read reloads it for the new
        ''' number.
        ''' </summary>
        Public Property BatchAreaNo As Integer
            Get
                Return _BatchAreaNo
            End Get
            Set(value As Integer)
                _BatchAreaNo = value
                _BatchArea = Nothing
                OnPropertyChanged("BatchAreaNo")
            End Set
        End Property
        Private _BatchAreaNo As Integer

        Public ReadOnly Property BatchArea As BatchArea
            Get
                ' The area is fetched once and then cached, using a new BatchConfig for the
                ' lookup.
                If _BatchArea Is Nothing Then _BatchArea = BatchArea.GetBatchArea(New SeldaRio.BatchXpert.DataBase.BatchConfig, _BatchAreaNo)
                Return _BatchArea
            End Get
        End Property
    Private _BatchArea As BatchArea

    Public ReadOnly Property Recipe As Recipe
        Get
            ' The recipe lookup uses both _ProgramNo and _BatchAreaNo, each through a new
            ' BatchConfig.
            If _Recipe Is Nothing Then _Recipe = Recipe.GetRecipe(New SeldaRio.BatchXpert.DataBase.BatchConfig, _ProgramNo, _BatchAreaNo)
            Return _Recipe
        End Get
    End Property
    Private _Recipe As Recipe

    Public Overrides Function ToString() As String
        ' When Name is blank or whitespace, the label becomes "<area name>: <recipe name>", which
        ' triggers both lazy lookups.
        If String.IsNullOrWhiteSpace(Name) Then Return BatchArea.Name & ": " & Recipe.Name
        Return Name
    End Function
    Public Event PropertyChanged(sender As System.Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
