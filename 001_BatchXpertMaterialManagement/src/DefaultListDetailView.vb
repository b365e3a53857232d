Option Explicit On
Imports SeldaRio.Localization

''' <summary>
''' Default DetailView for ListModels
''' </summary>
Partial Public Class DefaultListDetailView

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The grid shows the given list. Its ReadOnly flag is bound to the view model, so logging out
    ''' locks editing in the grid.
    ''' </summary>
    Sub New(ViewModel As ViewModelBase, List As IEnumerable)
        MyBase.New(ViewModel)
        InitializeComponent()

        Label1.Text = ViewModel.ToString
        DataGridView.DataSource = List
        ' Rows are added with the ribbon's New: Mono's grid stores a blank row when its own new row
        ' is entered and leaves the typed one unsaved.
        DataGridView.AllowUserToAddRows = False
        DataGridView.DataBindings.Add(New System.Windows.Forms.Binding("ReadOnly", ViewModel, "ReadOnly"))

        'Handle UI CultureChanges/ Update ToString Methods
        AddHandler UICultureChanger.UICultureChanged, AddressOf LanguageChanged
        AddHandler Disposed, Sub() RemoveHandler UICultureChanger.UICultureChanged, AddressOf LanguageChanged
    End Sub

    Private Sub DataGridView_DataBindingComplete(sender As System.Object, e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGridView.DataBindingComplete
        DataGridView.AutoResizeColumns()
    End Sub
    ''' <summary>
    ''' ToString depends on the UI language, so the heading is reread here.
    ''' </summary>
    Private Sub LanguageChanged(sender As Object, e As UICultureChangedEventArgs)
        Label1.Text = ViewModel.ToString
    End Sub
End Class
