Namespace Global.SeldaRio.BatchXpert

    ''' <summary>The rights (bit numbers of BC_USERS.FLAGS) this program checks.</summary>
    Public Module UserRights
        ''' <summary>Editing control modules: the editor's plant-configuration right.</summary>
        Public Const EditDataBaseSettings As Integer = WeldeNia.LoginHelper.EditorUserLevel.PlantConfigEdit
    End Module

End Namespace
