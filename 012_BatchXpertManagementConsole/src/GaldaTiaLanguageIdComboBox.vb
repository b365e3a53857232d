' Drop-down list of LanguageMapping entries whose selection reads and writes as either a
' CultureInfo or a GaldaTiaLanguageId. The constructor and Fill load the same entries and select
' the first. Both setters scan the items and select the one that matches. The nested
' CultureInfoBinding lets a string property on a data source bind to SelectedCultureInfo by
' converting culture names to CultureInfo objects and back.
Imports System.ComponentModel
Imports SeldaRio.BatchXpert.Environment.GaldaTiaCultureConverter
Imports SeldaRio.BatchXpert.Environment

''' <summary>
''' Lists the LanguageMapping entries and exposes the selection as either a CultureInfo or a
''' GaldaTia language id.
''' </summary>
Public Class GaldaTiaLanguageIdComboBox
    Inherits ComboBox

    Public Property SelectedCultureInfo As System.Globalization.CultureInfo
        Get
            If Me.SelectedItem Is Nothing Then
                Return Nothing
            End If

            Dim item As LanguageMappingItem = TryCast(Me.SelectedItem, LanguageMappingItem)
            If item Is Nothing Then Return Nothing

            Return item.CultureInfo
        End Get
        Set(value As System.Globalization.CultureInfo)
            For Each item As LanguageMappingItem In Me.Items
                ' Matching is by culture name, so a separate instance of the same culture still
                ' matches; if several items match, the last one stays selected.
                If item.CultureInfo.ToString = value.ToString Then
                    Me.SelectedItem = item
                End If
            Next
        End Set
    End Property

    Public Property SelectedGaldaTiaLanguageID As GaldaTiaLanguageId
        Get
            If Me.SelectedItem Is Nothing Then
                ' With nothing selected the enum's zero value comes back, not an error.
                Return 0
            End If

            Dim item As LanguageMappingItem = TryCast(Me.SelectedItem, LanguageMappingItem)
            If item Is Nothing Then Return 0

            Return item.GaldaTiaLangID
        End Get
        Set(value As GaldaTiaLanguageId)
            For Each item As LanguageMappingItem In Me.Items
                ' If no item has the id, the selection stays as it was.
                If item.GaldaTiaLangID = value Then
                    Me.SelectedItem = item
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Hidden keeps the designer from writing the items into the form's generated code.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Items As System.Windows.Forms.ComboBox.ObjectCollection
        Get
            Return MyBase.Items
        End Get
    End Property

    Public Sub New()
        Me.Items.Clear()
        Me.DropDownStyle = ComboBoxStyle.DropDownList

        For Each l As LanguageMappingItem In LanguageMapping
            Me.Items.Add(l)
        Next

        ' Assumes LanguageMapping has at least one entry; otherwise index 0 doesn't exist.
        Me.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Repeats the constructor's loading, so the list can be rebuilt after LanguageMapping changes.
    ''' </summary>
    Public Sub Fill()
        Me.Items.Clear()
        Me.DropDownStyle = ComboBoxStyle.DropDownList

        For Each l As LanguageMappingItem In LanguageMapping
            Me.Items.Add(l)
        Next

        Me.SelectedIndex = 0
    End Sub

    Public Class CultureInfoBinding
        Inherits Binding

        Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String)
            ' The source is written on every change of the bound property, not only on validation.
            MyBase.New(propertyName, dataSource, dataMember, True, DataSourceUpdateMode.OnPropertyChanged)
        End Sub

        Protected Overrides Sub OnFormat(ByVal cevent As System.Windows.Forms.ConvertEventArgs)
            ' Turns the data source's culture name into a CultureInfo, e.g. "de-DE" becomes the
            ' German (Germany) culture.
            If cevent.DesiredType Is GetType(System.Globalization.CultureInfo) Then cevent.Value = New System.Globalization.CultureInfo(CStr(cevent.Value))
            MyBase.OnFormat(cevent)
        End Sub
        Protected Overrides Sub OnParse(ByVal cevent As System.Windows.Forms.ConvertEventArgs)
            ' Turns the selected CultureInfo back into its name, e.g. "de-DE", for the data
            ' source.
            If cevent.DesiredType Is GetType(String) Then cevent.Value = CType(cevent.Value, System.Globalization.CultureInfo).Name
            MyBase.OnParse(cevent)
        End Sub
    End Class
End Class
