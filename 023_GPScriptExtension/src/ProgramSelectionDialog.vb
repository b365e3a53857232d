' A Windows Forms dialog that lists the recipes of one class not blocked for execution, showing
' number and name, and returns the chosen number through SelectedValue. Numbers of 1000 or more
' get a pink background and the second image. Selecting a number that is not listed adds a
' placeholder row "Recipe n". A selection change shows the matching recipe-class details for the
' dialog's class. DialogResult starts as Cancel and is set by the OK and Cancel buttons.
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports System.Windows.Forms

Public Class ProgramSelectionDialog

    ''' <summary>
    ''' A row that carries either a real Recipe or, as a placeholder, only a number.
    ''' </summary>
    Private Class RecipeListItem
        Inherits ListViewItem
        Public Sub New(Recipe As Recipe)
            ' Sets the backing field of the Recipe auto-property.
            Me._Recipe = Recipe
            Me.Value = Recipe.No
            MyBase.Text = Value
            MyBase.SubItems.Add(Recipe.Name)
            ImageIndex = 0
            SetBackColor()
        End Sub

        ''' <summary>
        ''' Placeholder row: Recipe stays Nothing, so selecting it leaves the detail view unchanged.
        ''' </summary>
        Public Sub New(Value As Single)
            Me._Value = Value
            MyBase.Text = Value
            MyBase.SubItems.Add("Recipe " & Value)
            ImageIndex = 0
            SetBackColor()
        End Sub
        Private Sub SetBackColor()
            ' For example, 999.5 keeps the default look, while 1000 becomes pink with image 1.
            If Me.Value >= 1000 Then
                MyBase.BackColor = Color.LightPink
                ImageIndex = 1
            End If
        End Sub


        Public Property Value As Single
        Public Property Recipe As SeldaRio.BatchXpert.DataBase.BatchConfiguration.Recipe
    End Class

    Public Property SelectedValue As Single
        Get
            ' Nothing converts to 0 for a Single, so no selection and a non-recipe row both yield
            ' 0.
            If ListView.SelectedItems.Count = 0 Then Return Nothing

            Dim Recipe = TryCast(ListView.SelectedItems(0), RecipeListItem)
            If Recipe Is Nothing Then
                Return 0
            Else
                Return Recipe.Value
            End If
        End Get
        Set(value As Single)
            SelectByValue(value)
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    ''' <summary>
    ''' Chain: New() runs InitializeComponent, New(Class) fills the list, then the initial value is
    ''' selected.
    ''' </summary>
    Sub New([Class] As [Class], InitialSelectedValue As Single)
        Me.New([Class])
        Me.SelectByValue(InitialSelectedValue)
    End Sub

    Sub New([Class] As [Class])
        Me.New()
        _Class = [Class]


        RefreshListView([Class])
        ListView.Select()
        Me.Text = [Class].Name
        ' Stays Cancel unless OK is pressed, so closing the window any other way reports Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub RefreshListView([Class] As [Class])
        For Each Rec In [Class].GetRecipes
            If Not Rec.isBlockedForExecution Then
                ListView.Items.Add(New RecipeListItem(Rec))
            End If
        Next
    End Sub

    Public Sub SelectByValue(Value As Single)
        ' Zero and negative values are ignored, so setting SelectedValue to 0 leaves the selection
        ' unchanged.
        If Value <= 0 Then Exit Sub
        ' If a handle exists on another thread, the call is re-queued onto the UI thread with the
        ' same value.
        If Me.InvokeRequired AndAlso Me.IsHandleCreated Then
            ' From another thread the selection is queued and happens after this call returns. Before
            ' the dialog is shown it has no handle to queue on (Mono asks for Invoke all the same)
            ' and selects at once.
            Me.BeginInvoke(New Action(Of Single)(AddressOf SelectByValue), Value)
            Exit Sub
        End If
        Dim FoundEntry As RecipeListItem = Nothing
        ' The loop does not stop at a match, so with duplicate numbers the last row wins.
        For Each Item As RecipeListItem In ListView.Items
            If Item.Value = Value Then
                FoundEntry = Item
            End If
        Next
        If FoundEntry Is Nothing Then
            ' A number not in the list is appended as a placeholder row and then selected.
            FoundEntry = New RecipeListItem(Value)
            ListView.Items.Add(FoundEntry)
        End If
        ' Clearing first leaves exactly one selected row.
        ListView.SelectedIndices.Clear()
        ListView.SelectedIndices.Add(FoundEntry.Index)
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' When the selected row has no Recipe, or none of its recipe classes matches, the detail view
    ''' keeps its previous content.
    ''' </summary>
    Private Sub ListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView.SelectedIndexChanged
        If ListView.SelectedItems.Count = 0 Then
            ProgramDetailView1.RecipeClass = Nothing
            Exit Sub
        End If

        Dim Rec = TryCast(ListView.SelectedItems(0), RecipeListItem)
        If Rec Is Nothing Then
            ProgramDetailView1.RecipeClass = Nothing
            Exit Sub
        End If
        If Rec.Recipe IsNot Nothing Then
            For Each RecClass In Rec.Recipe.GetRecipeClasses
                ' Matched by class number, not by object identity.
                If RecClass.Class.No = _Class.No Then
                    ProgramDetailView1.RecipeClass = RecClass
                    Exit Sub
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Set only by the New(Class) constructors.
    ''' </summary>
    Private _Class As [Class]
End Class
