''' <summary>
''' Shows the batch configuration as a tree of areas, recipe texts, classes, phases and setpoint
''' parameters, and returns the row the user picked at each level. The tree is built once, on the
''' first Load, from the BatchConfig given to the constructor, and its dataset is loaded first if it
''' is not loaded yet. Every node's Tag holds its data row. Each Selected property walks up from the
''' selected node to the nearest node whose Tag has the requested row type, so picking a parameter
''' also yields its phase, class, recipe text and area.
''' </summary>
Public Class SelectPhaseIDDialog
	Private _BC As SeldaRio.BatchXpert.DataBase.BatchConfig
	''' <summary>
	''' Makes RefreshTreeView run only once, so a second Load event does not add every node again.
	''' </summary>
	Private isLoaded As Boolean = False
	''' <summary>
	''' Nothing when the selection sits above parameter level, for example on a phase node.
	''' </summary>
	Public ReadOnly Property SelectedParameter As SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_STEP_SETPOINTSRow
		Get
			Return CType(TryFindSelectedTag(GetType(SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_STEP_SETPOINTSRow)), SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_STEP_SETPOINTSRow)

		End Get
	End Property

	Public ReadOnly Property SelectedRecipe As SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_RECIPE_TEXTRow
		Get
			Return CType(TryFindSelectedTag(GetType(SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_RECIPE_TEXTRow)), SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_RECIPE_TEXTRow)

		End Get
	End Property

	Public ReadOnly Property SelectedClass As SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_CLASSESRow
		Get
			Return CType(TryFindSelectedTag(GetType(SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_CLASSESRow)), SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_CLASSESRow)

		End Get
	End Property

	Public ReadOnly Property SelectedPhase As SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_STEP_PHASESRow
		Get
			Return CType(TryFindSelectedTag(GetType(SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_STEP_PHASESRow)), SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_STEP_PHASESRow)

		End Get
	End Property

	Public ReadOnly Property SelectedArea As SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_AREASRow
		Get
			Return CType(TryFindSelectedTag(GetType(SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_AREASRow)), SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_AREASRow)

		End Get
	End Property

	''' <summary>
	''' The type test is an exact match using Is, so a derived row type would not match. It returns
	''' Nothing if no node is selected or no node up the chain has that type. Example: if a
	''' parameter node is selected and T is BC_CLASSESRow, the walk goes parameter, then phase, then
	''' class, and returns the class row.
	''' </summary>
	Private Function TryFindSelectedTag(ByVal T As Type) As Object
		' Mono's tree view forgets its selection when the closed dialog loses its handle: the last selected node stands in.
		Dim EditNode As TreeNode = If(TreeViewParameters.SelectedNode, _LastSelectedNode)
		While EditNode IsNot Nothing
			If EditNode.Tag IsNot Nothing AndAlso EditNode.Tag.[GetType]() Is T Then
				Return EditNode.Tag
			End If
			EditNode = EditNode.Parent
		End While
		Return Nothing
	End Function

	''' <summary>
	''' The new BatchConfig is filled on the first Load if its dataset is not loaded.
	''' </summary>
	Public Sub New()
		MyClass.New(New SeldaRio.BatchXpert.DataBase.BatchConfig())
	End Sub
	''' <summary>
	''' Shows the exception in a modal dialog, so a failed tree build does not escape the Load
	''' event.
	''' </summary>
	Public Sub HandleError(ByVal ex As Exception)
		Dim ed As SeldaRio.Forms.ExceptionDialog = New SeldaRio.Forms.ExceptionDialog(ex)
		ed.ShowDialog()
	End Sub

	''' <summary>
	''' The constructor of the <see cref="SelectPhaseIDDialog"/>. The configuration will be loaded later
	''' </summary>
	''' <remarks></remarks>
	Public Sub New(ByVal BC As SeldaRio.BatchXpert.DataBase.BatchConfig)
		MyBase.New()
		' This call is required by the designer.
		InitializeComponent()
		' RefreshTreeView uses _BC without checking it, so a null is rejected here.
		If BC Is Nothing Then Throw New ArgumentNullException("BC")
		' Add any initialization after the InitializeComponent() call.
		_BC = BC
	End Sub

	''' <summary>
	''' Updated on every AfterSelect, and used by TryFindSelectedTag when SelectedNode is Nothing.
	''' </summary>
	Private _LastSelectedNode As TreeNode
	Private Sub TreeViewParameters_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewParameters.AfterSelect
		_LastSelectedNode = e.Node
	End Sub

	Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
		Me.DialogResult = Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
		Me.DialogResult = Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub
	''' <summary>
	''' If loading fails, the error is shown and the dialog stays open, possibly with only part of
	''' the tree.
	''' </summary>
	Private Sub SelectPhaseIDDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		Try
			RefreshTreeView()
		Catch ex As Exception
			HandleError(ex)
		End Try
	End Sub

	Private Sub RefreshTreeView()
		If Not isLoaded Then
			isLoaded = True
			' A BatchConfig whose dataset is already loaded is used as it is, not loaded again.
			If Not _BC.isDataSetLoaded Then
				_BC.Load()
			End If

			For Each area As SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_AREASRow In _BC.DataSet.BC_AREAS
				Dim n As TreeNode = TreeViewParameters.Nodes.Add(GetRowText(area))
				n.Tag = area
				n.ImageKey = "BatchArea"
				n.SelectedImageKey = n.ImageKey
				For Each r As SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_RECIPE_TEXTRow In area.GetBC_RECIPE_TEXTRows
					Dim l As TreeNode = n.Nodes.Add(GetRowText(r))
					l.Tag = r
					l.ImageKey = "Recipe"
					l.SelectedImageKey = l.ImageKey

					' Finds the recipe rows for this recipe text. A class is added only when its
					' area matches the recipe text's area, so a recipe used by classes in several
					' areas lists under each area only that area's classes.
					For Each rec As SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_RECIPESRow In _BC.DataSet.BC_RECIPES.Select(String.Format("BC_RECIPE_NO='{0}'", r.NO))
						If rec.BC_CLASSESRow.BC_AREA_NO = r.BC_AREA_NO Then
							Dim k As TreeNode = l.Nodes.Add(GetRowText(rec.BC_CLASSESRow))
							k.Tag = rec.BC_CLASSESRow
							k.ImageKey = "Class"
							k.SelectedImageKey = k.ImageKey
							For Each p As SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_STEP_PHASESRow In rec.GetBC_STEP_PHASESRows
								' Phase labels put the step phase number before the phase text,
								' and parameter labels do the same with the parameter number.
								Dim m As TreeNode = k.Nodes.Add(p.NO & ": " & GetRowText(p.BC_PHASESRow))
								m.Tag = p
								m.ImageKey = "Phase"
								m.SelectedImageKey = m.ImageKey
								For Each s As SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_STEP_SETPOINTSRow In p.GetBC_STEP_SETPOINTSRows()
									Dim j As TreeNode = m.Nodes.Add(s.BC_PARAMSRow.NO & ": " & GetRowText(s.BC_PARAMSRow))
									j.Tag = s
									j.ImageKey = "Parameter"
									j.SelectedImageKey = j.ImageKey
								Next
							Next
						End If
					Next
				Next
			Next
		End If
	End Sub

	''' <summary>
	''' Reads TEXT_1 or TEXT_2 for the two named languages and TEXT_0 for any other LanguageID. The
	''' column value is converted to String on return.
	''' </summary>
	Private Function GetRowText(dr As System.Data.DataRow) As String
		Select Case _BC.LanguageID
			Case SeldaRio.BatchXpert.DataBase.EnumLanguageID.Lang1
				Return dr("TEXT_1")
			Case SeldaRio.BatchXpert.DataBase.EnumLanguageID.Lang2
				Return dr("TEXT_2")
			Case Else
				Return dr("TEXT_0")
		End Select
	End Function

End Class
