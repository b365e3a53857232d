' Shared base for the exporters. It holds the cancel flag that subclasses check before each module
' and the ModuleExported event they raise for progress. It also provides the tag filter all
' exports use and helpers that build a comma-joined key identifying one tag of one module.
Imports SeldaRio.BatchXpert.PLC.ControlModules

Public MustInherit Class CMExporterBase
    ''' <summary>
    ''' Named after the runtime subclass, so log messages show which exporter wrote them.
    ''' </summary>
    Protected Log As New SeldaRio.Logging.Logger(Me.GetType.Name)
    Public Event ModuleExported As EventHandler(Of ModuleExportedEventArgs)

    Public MustOverride Sub ExportModules(ByVal cms As IList(Of CMBase))
    Public MustOverride Sub ExportModule(ByVal cm As CMBase)

    Protected Property CancelationPending As Boolean = False
    ''' <summary>
    ''' Only sets a flag: a running ExportModules stops at its next module check, and each new
    ''' ExportModules run clears the flag again.
    ''' </summary>
    Public Sub Cancel()
        CancelationPending = True
        Log.Info("Export Canceled")
    End Sub

    Protected Overridable Sub OnModuleExported(e As ModuleExportedEventArgs)
        RaiseEvent ModuleExported(Me, e)
    End Sub

    Protected Function CheckExportFilterModule(ByVal cm As CMBase) As Boolean
        Return True
    End Function

    Protected Function CheckExportFilterTag(ByVal Tag As CMTag) As Boolean
        ' Tags without a value, and any tag that is not a parameter tag, are left out of every
        ' export.
        If Tag.Value Is Nothing Then Return False
        If Tag.TagType <> CMTag.EnumTagType.ParameterTag Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Both overloads give the same format, e.g. module type Foo, number 3, PLC 1, tag Speed gives
    ''' "Foo,3,1,Speed", so stored rows and live tags can be matched.
    ''' </summary>
    Protected Function GetLookupKey(ByVal dr As DataRow) As String
        Return dr.Item("CM_TYPE") & "," & dr.Item("CM_NO") & "," & dr.Item("CM_PLC_NO") & "," & dr.Item("TAG_NAME")
    End Function

    Protected Function GetLookupKey(ByVal tag As SeldaRio.BatchXpert.PLC.ControlModules.CMTag, ByVal cm As CMBase)
        Return cm.GetType().Name & "," & cm.No & "," & cm.PlcNo & "," & tag.Name
    End Function

#Region "Event Argument"
    Public Class ModuleExportedEventArgs
        Inherits EventArgs

        Public Sub New()
        End Sub

        Public Sub New(ByVal [Module] As CMBase)
            _Module = [Module]
        End Sub

        Public Sub New(ByVal [Module] As CMBase, ByVal ModNo As Integer, ByVal ModCnt As Integer)
            _Module = [Module]
            _ModuleNo = ModNo
            _ModuleCount = ModCnt
        End Sub

        Public Property [Module] As CMBase

        ''' <summary>
        ''' Defaults of 1 make the constructors without counts report progress as 1 of 1.
        ''' </summary>
        Private _ModuleNo As Integer = 1
        Public Property ModuleNo As Integer
            Get
                Return _ModuleNo
            End Get
            Set(ByVal value As Integer)
                _ModuleNo = value
            End Set
        End Property

        Private _ModuleCount As Integer = 1
        Public Property ModuleCount As Integer
            Get
                Return _ModuleCount
            End Get
            Set(ByVal value As Integer)
                _ModuleCount = value
            End Set
        End Property
    End Class
#End Region ' Event Argument
End Class
