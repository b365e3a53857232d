Namespace My.Resources

    ''' <summary>
    ''' The helper's resources (Resources.resx): XmlDocuFile, the XML documentation of the 005 data layer, which
    ''' XmlDocuProvider reads for the tooltips of the report functions.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("BatchXpert_Report_Creation_Helper.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property XmlDocuFile() As String
            Get
                Return ResourceManager.GetString("XmlDocuFile")
            End Get
        End Property

    End Module

End Namespace
