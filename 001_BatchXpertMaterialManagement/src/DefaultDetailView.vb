Option Explicit On
Option Infer On
Option Strict On

Imports SeldaRio.Forms
Imports System.ComponentModel
Imports SeldaRio.Localization

''' <summary>
''' DetailView for DetailModels
''' </summary>
Partial Public Class DefaultDetailView

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The property grid edits ViewModel.Model directly. Its ReadOnly flag is bound to the view
    ''' model, so edits are allowed only while a user is logged in.
    ''' </summary>
    Sub New(ViewModel As ViewModelBase)
        MyBase.New(ViewModel)

        InitializeComponent()

        'Bind Model to PropertyEditor ReadOnly Proprty
        PropertyGrid.DataBindings.Add(New System.Windows.Forms.Binding("ReadOnly", ViewModel, "ReadOnly"))

        'Apply ViewModel.Model to PropertyEditor
        PropertyGrid.SelectedObject = ViewModel.Model
        'Write DisplayText
        Label1.Text = ViewModel.ToString

        'Handle UI CultureChanges/ Update ToString Methods
        AddHandler UICultureChanger.UICultureChanged, AddressOf LanguageChanged
        AddHandler Disposed, Sub() RemoveHandler UICultureChanger.UICultureChanged, AddressOf LanguageChanged
    End Sub
    ''' <summary>
    ''' Handle UI CultureChanges/ Update ToString Methods
    ''' </summary>
    Private Sub LanguageChanged(sender As Object, e As UICultureChangedEventArgs)
        ' Recomputed because the heading text depends on the UI language.
        Label1.Text = ViewModel.ToString
    End Sub
End Class
