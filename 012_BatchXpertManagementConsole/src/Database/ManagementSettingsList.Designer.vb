Namespace Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ManagementSettingsList
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ManagementSettingsList))
        Me.ListView = New System.Windows.Forms.ListView()
        Me.ColumnName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageListItems = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'ListView
        '
        resources.ApplyResources(Me.ListView, "ListView")
        Me.ListView.CheckBoxes = True
        Me.ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnName, Me.ColumnValue})
        Me.ListView.FullRowSelect = True
        Me.ListView.GridLines = True
        Me.ListView.Name = "ListView"
        Me.ListView.SmallImageList = Me.ImageListItems
        Me.ListView.UseCompatibleStateImageBehavior = False
        Me.ListView.View = System.Windows.Forms.View.Details
        '
        'ColumnName
        '
        resources.ApplyResources(Me.ColumnName, "ColumnName")
        '
        'ColumnValue
        '
        resources.ApplyResources(Me.ColumnValue, "ColumnValue")
        '
        'ImageListItems
        '
        Me.ImageListItems.ImageStream = CType(resources.GetObject("ImageListItems.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListItems.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListItems.Images.SetKeyName(0, "Failed")
        Me.ImageListItems.Images.SetKeyName(1, "Modified")
        Me.ImageListItems.Images.SetKeyName(2, "OK")
        Me.ImageListItems.Images.SetKeyName(3, "Unknown")
        Me.ImageListItems.Images.SetKeyName(4, "Mismatch")
        '
        'ManagementSettingsList
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ListView)
        Me.Name = "ManagementSettingsList"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageListItems As System.Windows.Forms.ImageList

End Class
End Namespace
