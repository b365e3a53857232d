''' <summary>
''' Base type whose overridable TabPage property returns Nothing unless a derived class supplies a
''' RibbonTab.
''' </summary>
Public Class ProjectAdminToolBase

    Overridable ReadOnly Property TabPage As Windows.Forms.RibbonTab
        Get
            Return Nothing
        End Get
    End Property
End Class
