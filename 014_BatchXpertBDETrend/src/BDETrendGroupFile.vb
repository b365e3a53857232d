Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports SeldaRio.Tools
Imports SeldaRio.XML

''' <summary>
''' Holds a group of trend items and stores it as an XML file whose root element is
''' "BatchXpertBDETrend". Only Name raises PropertyChanged, and BDETrendGroupTreeItem relies on that
''' event to keep its label current.
''' </summary>
Public Class BDETrendGroupFile : Implements INotifyPropertyChanged
    Public Sub New()
        TrendItems = New List(Of BDETrendParameterItem)
        _Name = "BDE Trend Group"
    End Sub

    Private Shared log As New SeldaRio.Logging.Logger("BDETrendGroupFile")


    Private Const XMLRoot As String = "BatchXpertBDETrend"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    <Browsable(False)>
    Public Property TrendItems As List(Of BDETrendParameterItem)
    <Browsable(False)>
    Public Property FileName As String
    ''' <summary>
    ''' Save uses this extension to build the file path, and GetTrendGroupFileNames uses it as the
    ''' search pattern.
    ''' </summary>
    Shared ReadOnly Property FileExtenstion As String
        Get
            Return ".bdetrd"
        End Get
    End Property
    ''' <summary>
    ''' The trailing backslash lets Save append Name and the extension directly. For example, Name
    ''' "Dryer" becomes "...\BDE Trend\Dryer.bdetrd" under the report template path.
    ''' </summary>
    Shared ReadOnly Property BaseDirectory As String
        Get
            Return SeldaRio.BatchXpert.Environment.BxInstallation.GetFilebasedReportTemplatePath() & "BDE Trend\"
        End Get
    End Property
    Private _Name As String
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Name"))
        End Set
    End Property

    Public Sub Load(fileName As String)
        Me.FileName = fileName
        Load()
    End Sub

    ''' <summary>
    ''' LoadNew deserializes a fresh instance from the current FileName. That instance and Me are
    ''' then passed to ObjectTools.CopyPropertiesTo, so this object keeps its identity and existing
    ''' references to it, such as a tree node's Tag, stay valid.
    ''' </summary>
    Public Sub Load()
        ObjectTools.CopyPropertiesTo(LoadNew(Me.FileName), Me)
    End Sub

    Public Shared Function LoadNew(fileName As String) As BDETrendGroupFile
        Dim serializer As New XMLDocumentSerializer
        Dim rslt As XmlDocument = New XmlDocument
        ' With no resolver set, Load does not fetch external DTDs or entities that the file refers
        ' to.
        rslt.XmlResolver = Nothing
        rslt.Load(fileName)
        Dim retVal As BDETrendGroupFile = Nothing
        Try
            retVal = CType(serializer.Deserialize(rslt, XMLRoot), BDETrendGroupFile)
        Catch ex As Exception
            log.Error($"Deserializing of file {fileName} failed. Try to Recover", ex)
            ' Every "BDETrendIParameterItem" in the markup is renamed to "BDETrendParameterItem",
            ' and deserialization is tried again. If the retry succeeds, the rewritten XML
            ' overwrites the file. If it fails, that exception leaves LoadNew uncaught.
            rslt.InnerXml = rslt.InnerXml.Replace("BDETrendIParameterItem", "BDETrendParameterItem")
            retVal = CType(serializer.Deserialize(rslt, XMLRoot), BDETrendGroupFile)
            rslt.Save(fileName)
            log.Info($"file {fileName} successfully recovered")
        End Try
        ' FileName is not read from the XML. It is set to the path that was actually loaded, so
        ' Save can compare it with the new path and tell when a rename happened.
        retVal.FileName = fileName
        Return retVal
    End Function

    Public Sub Save()
        Dim oldFile As String = Me.FileName
        Try
            ' The path always comes from Name, so renaming the group moves its file the next time
            ' Save runs.
            Me.FileName = BaseDirectory & Name & FileExtenstion
            Dim di As New DirectoryInfo(BaseDirectory)
            If di.Exists = False Then di.Create()
            ' A name changed only in letter case may be the very file the write replaces, so that
            ' old file goes first.
            If Not String.IsNullOrEmpty(oldFile) AndAlso Path.GetFullPath(oldFile) <> Path.GetFullPath(FileName) AndAlso
                String.Equals(Path.GetFullPath(oldFile), Path.GetFullPath(FileName), StringComparison.OrdinalIgnoreCase) Then File.Delete(oldFile)
            Dim serializer As New XMLDocumentSerializer
            serializer.SerializeToXMLDocument(Me, XMLRoot).Save(Me.FileName)
            ' Once the new file is written, the old file is deleted only when its path differs
            ' even ignoring case. A case-only rename was already handled before the write, and an
            ' unchanged path is left alone.
            If Not String.IsNullOrEmpty(oldFile) AndAlso Not String.Equals(Path.GetFullPath(oldFile), Path.GetFullPath(FileName), StringComparison.OrdinalIgnoreCase) Then
                Dim [of] As New FileInfo(oldFile)
                If [of].Exists Then [of].Delete()
            End If
        Catch ex As Exception
            log.Error($"file {Me.FileName} could not be saved to disk", ex)
            Me.FileName = oldFile
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The search also covers subdirectories. If the base directory does not exist, the result is
    ''' an empty list rather than an exception.
    ''' </summary>
    Public Shared Function GetTrendGroupFileNames() As List(Of FileInfo)
        Dim retVal As New List(Of FileInfo)
        Dim di As New DirectoryInfo(BaseDirectory)
        If di.Exists Then
            retVal.AddRange(di.GetFiles("*" & FileExtenstion, SearchOption.AllDirectories))
        End If

        Return retVal
    End Function

End Class

''' <summary>
''' This tree node stores the group in Tag. Its label follows the group's Name through the
''' PropertyChanged event.
''' </summary>
Public Class BDETrendGroupTreeItem : Inherits TreeNode
    Public Sub New(BDETrendGroup As BDETrendGroupFile)
        Me.Tag = BDETrendGroup
        Me.Text = BDETrendGroup.Name
        Me.ImageKey = "Group"
        ' Using the same key for the selected image keeps the icon the same when the node is
        ' selected.
        Me.SelectedImageKey = Me.ImageKey
        AddHandler BDETrendGroup.PropertyChanged, AddressOf OnPropertyChanged
    End Sub

    Public ReadOnly Property BDETrendGroup As BDETrendGroupFile
        Get
            Return Me.Tag
        End Get
    End Property

    Private Sub OnPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        Me.Text = BDETrendGroup.Name
    End Sub
End Class
