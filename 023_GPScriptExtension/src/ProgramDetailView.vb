' Fills a set of text fields with the details of one recipe-class object, and opens a recipe
' editor for it when its name label is clicked. Setting the RecipeClass property triggers the
' refresh. A Nothing value clears every field through the same reset used at construction. The
' click handler starts the editor for the first unit of the recipe's class.
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration

Public Class ProgramDetailView

    Private _RecipeClass As RecipeClass
    Public Property RecipeClass As RecipeClass
        Get
            Return _RecipeClass
        End Get
        Set(ByVal value As RecipeClass)
            _RecipeClass = value

            RefreshView()
        End Set
    End Property

    Public Sub New()

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ResetView()

    End Sub

    Private Sub RefreshView()

        If _RecipeClass Is Nothing Then

            ResetView()

        Else

            LabelRecipeName.Text = ""
            TextBoxComment.Text = ""

            ' Programm Data
            LabelRecipeName.Text = _RecipeClass.Recipe.Name
            TextBoxComment.Text = _RecipeClass.Remark
            TextBoxStatus.Text = _RecipeClass.Recipe.RecipeStatus.ToString
            TextBoxType.Text = _RecipeClass.Recipe.RecipeType.ToString
            TextBoxVersion.Text = _RecipeClass.Version
            ' Each field is built as the user, then ": ", then the date in its default string
            ' form.
            TextBoxChanged.Text = _RecipeClass.Recipe.ChangedBy & ": " & _RecipeClass.Recipe.ChangedDate
            TextBoxCreated.Text = _RecipeClass.Recipe.CreatedBy & ": " & _RecipeClass.Recipe.CreatedDate
            TextBoxRecNo.Text = _RecipeClass.Recipe.No

        End If

    End Sub
    Private Sub ResetView()

        ' Programm Data
        LabelRecipeName.Text = ""
        TextBoxVersion.Text = ""
        TextBoxChanged.Text = ""
        TextBoxComment.Text = ""
        TextBoxCreated.Text = ""
        TextBoxRecNo.Text = ""
        TextBoxStatus.Text = ""
        TextBoxType.Text = ""

    End Sub

    Private Sub LabelRecipeName_Click(sender As Object, e As EventArgs) Handles LabelRecipeName.Click

        ' The Count check keeps Units(0) from being read on a class with no units, so clicking
        ' then does nothing.
        If _RecipeClass IsNot Nothing AndAlso _RecipeClass.Class.Units.Count <> 0 Then
            Dim theUnit As Unit = _RecipeClass.Class.Units(0)

            SeldaRio.BatchXpert.Environment.BxApplications.BatchXpertRecipeEditor.Run(theUnit.Plc.No, theUnit.No, _RecipeClass.Recipe.No, 1)

        End If

    End Sub
End Class
