' Lets the user pick a node in a tree built from a BatchConfig dataset: areas, then their recipes,
' then the classes each recipe uses in that area, then step phases, then setpoints. The tree is
' filled once on Load, and each node is tagged with its data row. The Selected* properties then
' walk from the selected node up through its parents and return the nearest row of the requested
' type. Selecting a setpoint node therefore answers all five properties, while selecting an area
' answers only SelectedArea.
Imports BC = SeldaRio.BatchXpert.DataBase

Public Class SelectPhaseIDDialog

    Private _BC As BC.BatchConfig

    Public ReadOnly Property SelectedParameter As BC.BatchConfigDataSet.BC_STEP_SETPOINTSRow
        Get
            ' Setpoints are leaves, so this is non-null only when a setpoint node itself is
            ' selected.
            Return TryFindSelectedTag(GetType(BC.BatchConfigDataSet.BC_STEP_SETPOINTSRow))
        End Get
    End Property

    Public ReadOnly Property SelectedRecipe As BC.BatchConfigDataSet.BC_RECIPE_TEXTRow
        Get
            Return TryFindSelectedTag(GetType(BC.BatchConfigDataSet.BC_RECIPE_TEXTRow))

        End Get
    End Property
    Public ReadOnly Property SelectedClass As BC.BatchConfigDataSet.BC_CLASSESRow
        Get
            Return TryFindSelectedTag(GetType(BC.BatchConfigDataSet.BC_CLASSESRow))
        End Get


    End Property
    Public ReadOnly Property SelectedPhase As BC.BatchConfigDataSet.BC_STEP_PHASESRow
        Get
            Return TryFindSelectedTag(GetType(BC.BatchConfigDataSet.BC_STEP_PHASESRow))
        End Get

    End Property
    Public ReadOnly Property SelectedArea As BC.BatchConfigDataSet.BC_AREASRow
        Get
            Return TryFindSelectedTag(GetType(BC.BatchConfigDataSet.BC_AREASRow))
        End Get


    End Property


    ''' <summary>
    ''' The exact runtime type is compared, so a subclass of T would not match. It returns Nothing
    ''' when no node is selected or when no ancestor carries a row of type T.
    ''' </summary>
    Private Function TryFindSelectedTag(ByVal T As Type)
        ' Mono's tree view forgets its selection when the closed dialog loses its handle: the last selected node stands in.
        Dim CurrentNode As TreeNode = If(TreeViewParameters.SelectedNode, _LastSelectedNode)
        Do While (CurrentNode IsNot Nothing)
            If CurrentNode.Tag IsNot Nothing AndAlso CurrentNode.Tag.GetType = T Then Return CurrentNode.Tag

            CurrentNode = CurrentNode.Parent
        Loop
        Return Nothing
    End Function

    Public Sub New()
        ' Creates a fresh BatchConfig, which RefreshTreeView loads on demand because its dataset
        ' is not yet loaded.
        Me.New(New BC.BatchConfig)
    End Sub
    Public Sub HandleError(ByVal ex As Exception)
        Dim ed As New SeldaRio.Forms.ExceptionDialog(ex)
        ed.ShowDialog()
    End Sub
    Public Sub New(ByVal BC As SeldaRio.BatchXpert.DataBase.BatchConfig)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If BC Is Nothing Then Throw New ArgumentNullException("BC")
        Me._BC = BC

    End Sub

    Private _LastSelectedNode As TreeNode
    Private Sub TreeViewParameters_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewParameters.AfterSelect
        ' Feeds the fallback in TryFindSelectedTag.
        _LastSelectedNode = e.Node
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Guards RefreshTreeView so the tree is filled only once; a second fill would duplicate every
    ''' node.
    ''' </summary>
    Private isLoaded As Boolean = False
    Private Sub SelectPhaseIDDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            RefreshTreeView()
        Catch ex As Exception
            ' Load errors are shown in a dialog instead of being propagated, so the form stays
            ' open with whatever nodes were added before the failure.
            HandleError(ex)
        End Try
    End Sub

    Private Sub RefreshTreeView()


        If isLoaded = True Then Exit Sub
        ' The flag is set before filling, so a fill that fails part way is not retried by a later
        ' call.
        isLoaded = True


        If Not _BC.isDataSetLoaded Then _BC.Load()

        For Each area In _BC.DataSet.BC_AREAS
            Dim AreaNode As TreeNode = TreeViewParameters.Nodes.Add(GetRowText(area))
            AreaNode.Tag = area
            AreaNode.ImageKey = "BatchArea"
            AreaNode.SelectedImageKey = AreaNode.ImageKey
            For Each Recipe In area.GetBC_RECIPE_TEXTRows
                Dim RecipeNode As TreeNode = AreaNode.Nodes.Add(GetRowText(Recipe))
                RecipeNode.Tag = Recipe
                RecipeNode.ImageKey = "Recipe"
                RecipeNode.SelectedImageKey = RecipeNode.ImageKey

                ' Recipe rows are found through a filter expression, so Recipe.NO 7 gives the
                ' filter "BC_RECIPE_NO='7'".
                Dim RecipeRows As DataRow() = _BC.DataSet.BC_RECIPES.Select(String.Format("BC_RECIPE_NO='{0}'", Recipe.NO))
                For Each RecipeRow As BC.BatchConfigDataSet.BC_RECIPESRow In RecipeRows
                    ' Skips recipe rows whose class belongs to another area, so under each area
                    ' only that area's classes appear.
                    If RecipeRow.BC_CLASSESRow.BC_AREA_NO <> Recipe.BC_AREA_NO Then Continue For

                    Dim ClassNode As TreeNode = RecipeNode.Nodes.Add(GetRowText(RecipeRow.BC_CLASSESRow))
                    ClassNode.Tag = RecipeRow.BC_CLASSESRow
                    ClassNode.ImageKey = "Class"
                    ClassNode.SelectedImageKey = ClassNode.ImageKey
                    For Each Phase In RecipeRow.GetBC_STEP_PHASESRows()
                        ' The label puts the step-phase number before the phase text, so number 3
                        ' gives "3: " followed by the text.
                        Dim PhaseNode As TreeNode = ClassNode.Nodes.Add(Phase.NO & ": " & GetRowText(Phase.BC_PHASESRow))
                        PhaseNode.Tag = Phase
                        PhaseNode.ImageKey = "Phase"
                        PhaseNode.SelectedImageKey = PhaseNode.ImageKey
                        For Each Setpoint In Phase.GetBC_STEP_SETPOINTSRows
                            Dim ParamNode As TreeNode = PhaseNode.Nodes.Add(Setpoint.BC_PARAMSRow.NO & ": " & GetRowText(Setpoint.BC_PARAMSRow))
                            ParamNode.Tag = Setpoint
                            ParamNode.ImageKey = "Parameter"
                            ParamNode.SelectedImageKey = ParamNode.ImageKey
                        Next
                    Next
                Next

            Next

        Next

    End Sub

    Private Function GetRowText(dr As System.Data.DataRow) As String
        ' Lang1 and Lang2 select the TEXT_1 and TEXT_2 columns, and any other language ID falls
        ' back to TEXT_0. The column value is converted implicitly to String.
        Select Case _BC.LanguageID
            Case BC.EnumLanguageID.Lang1 : Return dr.Item("TEXT_1")
            Case BC.EnumLanguageID.Lang2 : Return dr.Item("TEXT_2")
            Case Else : Return dr.Item("TEXT_0")
        End Select
    End Function
End Class
