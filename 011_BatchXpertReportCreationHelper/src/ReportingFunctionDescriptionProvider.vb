' Builds lists of descriptions of the methods and properties that report templates can use, chosen
' by a filter value naming a report kind and a section within it. GetBatchXpertFunction maps each
' filter value to one of the public Get..._Functions methods. Each of those gathers a fixed set of
' data types, mostly widening from outer to inner levels such as batch, unit, event, step and
' parameter. Every type is scanned by reflection through GetReportingFunctions, which adds its
' methods first and then its properties. No state is kept between calls, and every call builds new
' lists.
Imports SeldaRio.ExpressionEvaluation
Imports SeldaRio.BatchXpert.Reporting.Core
Imports SeldaRio.BatchXpert.Reporting.Variables.Basic

''' <summary>
''' Provides informations about available reporting functions
''' </summary>
Public Class ReportingFunctionDescriptionProvider


#Region "BX Functions List Provider"
    ''' <summary>
    ''' Values are grouped in decades per report kind: the 10s for batch reports, the 20s for manual
    ''' reports, 30 for batch summaries and the 40s for recipes. The round value lists the kind as a
    ''' whole, and the numbers after it name sections. Within this class the numbers are only
    ''' matched in the Select Case of GetBatchXpertFunction and are never used arithmetically.
    ''' </summary>
    Public Enum BxReportFunctionFilter

        ''' <summary>
        ''' No filter (empty list)
        ''' </summary>
        none = 0

        ''' <summary>
        ''' BatchReport : Batch level properties
        ''' </summary>
        BatchReport = 10

        ''' <summary>
        ''' BatchReport: Properties available in document header
        ''' </summary>
        BatchReport_DocumentHeader = 11

        ''' <summary>
        ''' BatchReport: Properties available in document footer
        ''' </summary>
        BatchReport_DocumentFooter = 12

        ''' <summary>
        ''' BatchReport: Properties available in batch header
        ''' </summary>
        BatchReport_BatchHeader = 13

        ''' <summary>
        ''' BatchReport: Properties available in unit header
        ''' </summary>
        BatchReport_UnitHeader = 14

        ''' <summary>
        ''' BatchReport: Properties available in an event row
        ''' </summary>
        BatchReport_EventRow = 15

        ''' <summary>
        ''' BatchReport: Properties available in an setpint row
        ''' </summary>
        BatchReport_Setpoint = 16

        ''' <summary>
        ''' ManualReport : Batch level properties
        ''' </summary>
        ManualReport = 20

        ''' <summary>
        ''' ManualReport: Properties available in document header
        ''' </summary>
        ManualReport_DocumentHeader = 21

        ''' <summary>
        ''' ManualReport: Properties available in document footer
        ''' </summary>
        ManualReport_DocumentFooter = 22

        ''' <summary>
        ''' ManualReport: Properties available in ManOpRow
        ''' </summary>
        BManualReport_ManOpRow = 23

        ''' <summary>
        ''' BatchSummary : Batch and Universal properties
        ''' </summary>
        BatchSummary = 30


        ''' <summary>
        ''' Recipe: properties
        ''' </summary>
        Recipe = 40

        ''' <summary>
        ''' Recipe: Properties available in document header
        ''' </summary>
        Recipe_DocumentHeader = 41

        ''' <summary>
        ''' Recipe: Properties available in document footer
        ''' </summary>
        Recipe_DocumentFooter = 42

        ''' <summary>
        ''' Recipe: properties in recipe header
        ''' </summary>
        Recipe_RecipeHeader = 43

        ''' <summary>
        ''' Recipe: Properties available in recipe class header
        ''' </summary>
        Recipe_RecipeClassHeader = 44

        ''' <summary>
        ''' Recipe: Properties available in recipe step
        ''' </summary>
        Recipe_RecipeStep = 45

        ''' <summary>
        ''' Recipe: Properties available in table row
        ''' </summary>
        Recipe_Setpoint = 46

    End Enum


    ''' <summary>
    ''' Every path returns a newly built list. For example, BatchReport_UnitHeader (14) yields the
    ''' Batch descriptions followed by the Unit descriptions, each with its methods before its
    ''' properties.
    ''' </summary>
    Public Shared Function GetBatchXpertFunction(ByVal context As BxReportFunctionFilter) As IEnumerable(Of ReportingFunctionDescriptionBase)
        Select Case context
            ' An empty list is returned rather than Nothing, so the result can be iterated without
            ' a null check.
            Case BxReportFunctionFilter.none
                Return New List(Of ReportingFunctionDescriptionBase)
            Case BxReportFunctionFilter.BatchReport
                Return GetBatchReport_Functions()
            ' All six document header and footer filters share one list whatever the report kind.
            ' A change to GetBasic_Functions therefore shows up in batch, manual and recipe
            ' documents alike.
            Case BxReportFunctionFilter.BatchReport_DocumentHeader,
                 BxReportFunctionFilter.BatchReport_DocumentFooter,
                 BxReportFunctionFilter.ManualReport_DocumentHeader,
                 BxReportFunctionFilter.ManualReport_DocumentFooter,
                 BxReportFunctionFilter.Recipe_DocumentHeader,
                 BxReportFunctionFilter.Recipe_DocumentFooter

                Return GetBasic_Functions()


            Case BxReportFunctionFilter.BatchReport_BatchHeader
                Return GetBatchReport_BatchHeader_Functions()
            Case BxReportFunctionFilter.BatchReport_UnitHeader
                Return GetBatchReport_UnitHeader_Functions()
            Case BxReportFunctionFilter.BatchReport_EventRow
                Return GetBatchReport_EventRow_Functions()
            Case BxReportFunctionFilter.BatchReport_Setpoint
                Return GetBatchReport_Setpoint_Functions()

            ' Manual operation rows get only the ManOpEvent members. Unlike the batch report row
            ' filters, no outer-level type is added before them.
            Case BxReportFunctionFilter.BManualReport_ManOpRow
                Return GetManualOp_Functions()

            Case BxReportFunctionFilter.BatchSummary
                Return GetBatchSummary_Functions()

            ' GetRecipe_Functions and GetRecipe_RecipeParameter_Functions list the same five types
            ' in the same order, so filters 40 and 46 currently produce identical lists.
            Case BxReportFunctionFilter.Recipe
                Return GetRecipe_Functions()
            Case BxReportFunctionFilter.Recipe_RecipeHeader
                Return GetRecipe_RecipeHeader_Functions()

            Case BxReportFunctionFilter.Recipe_RecipeClassHeader
                Return GetRecipe_RecipeClassHeader_Functions()

            Case BxReportFunctionFilter.Recipe_RecipeStep
                Return GetRecipe_RecipeStep_Functions()

            ' Recipe setpoint rows get the recipe parameter list.
            Case BxReportFunctionFilter.Recipe_Setpoint
                Return GetRecipe_RecipeParameter_Functions()
        End Select
        ' This is reached by any value that no Case handles, such as an integer cast to the enum
        ' (for example 17) or a member added to the enum without a matching Case.
        Return New List(Of ReportingFunctionDescriptionBase)
    End Function
    ''' <summary>
    ''' A new ExpressionEvaluator is created on each call only to read its environment function
    ''' objects. Each object's runtime type is reflected through GetMethods and GetProperties, and
    ''' BasicTokens is appended last. Nothing removes duplicates, so two environment objects of the
    ''' same type contribute their members twice.
    ''' </summary>
    Public Shared Function GetBasic_Functions() As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)
        Dim evaluator As New ExpressionEvaluator
        ' GetType returns the runtime type of the object, so the listed members are those of the
        ' concrete class rather than of the list's declared element type.
        For Each FctObject In evaluator.EnvironmentFunctionsList
            ret.AddRange(GetMethods(FctObject.GetType))
            ret.AddRange(GetProperties(FctObject.GetType))
        Next
        ret.AddRange(GetMethods(GetType(ReportBase.BasicTokens)))
        ret.AddRange(GetProperties(GetType(ReportBase.BasicTokens)))
        Return ret
    End Function
    ''' <summary>
    ''' The BatchSumReader members come first, followed by the same Batch members that the batch
    ''' report filters use.
    ''' </summary>
    Public Shared Function GetBatchSummary_Functions() As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchSumReader)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.Batch)))
        Return ret
    End Function
    Public Shared Function GetManualOp_Functions() As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.ManualOperations.ManOpEvent)))
        Return ret
    End Function

    ''' <summary>
    ''' All five recipe configuration types are included, from BatchArea down to RecipeParameter.
    ''' </summary>
    Public Shared Function GetRecipe_Functions() As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchArea)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.Recipe)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.RecipeClass)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.RecipeStep)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.RecipeParameter)))
        Return ret
    End Function
    ''' <summary>
    ''' The recipe section lists are cumulative. The recipe header has 2 types, the class header 3,
    ''' the step 4 and the parameter rows 5, always in the order BatchArea, Recipe, RecipeClass,
    ''' RecipeStep, RecipeParameter.
    ''' </summary>
    Public Shared Function GetRecipe_RecipeHeader_Functions() As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchArea)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.Recipe)))
        Return ret
    End Function
    Public Shared Function GetRecipe_RecipeClassHeader_Functions() As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchArea)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.Recipe)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.RecipeClass)))
        Return ret
    End Function
    Public Shared Function GetRecipe_RecipeStep_Functions() As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchArea)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.Recipe)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.RecipeClass)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.RecipeStep)))
        Return ret
    End Function
    Public Shared Function GetRecipe_RecipeParameter_Functions() As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchArea)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.Recipe)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.RecipeClass)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.RecipeStep)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchConfiguration.RecipeParameter)))
        Return ret
    End Function


    ''' <summary>
    ''' This covers the whole batch report with all five levels. Its content is the same as
    ''' GetBatchReport_Setpoint_Functions.
    ''' </summary>
    Public Shared Function GetBatchReport_Functions() As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.Batch)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.Unit)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.UnitStep)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.UnitParameter)))
        Return ret
    End Function
    ''' <summary>
    ''' The batch header only sees the Batch level.
    ''' </summary>
    Public Shared Function GetBatchReport_BatchHeader_Functions() As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.Batch)))
        Return ret
    End Function
    Public Shared Function GetBatchReport_UnitHeader_Functions() As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.Batch)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.Unit)))
        Return ret
    End Function
    ''' <summary>
    ''' Event rows include UnitStep but stop before UnitParameter. Only setpoint rows and the
    ''' whole-report filter add the parameter level.
    ''' </summary>
    Public Shared Function GetBatchReport_EventRow_Functions() As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.Batch)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.Unit)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.UnitStep)))
        Return ret
    End Function

    Public Shared Function GetBatchReport_Setpoint_Functions() As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.Batch)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.Unit)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.UnitEvent)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.UnitStep)))
        ret.AddRange(GetReportingFunctions(GetType(SeldaRio.BatchXpert.DataBase.BatchReport.UnitParameter)))
        Return ret
    End Function

    ''' <summary>
    ''' The methods and properties of one type are merged into a single base-typed list, with
    ''' methods first. AddRange accepts the derived-typed sequences because IEnumerable(Of T) is
    ''' covariant for reference types.
    ''' </summary>
    Private Shared Function GetReportingFunctions(Type As Type) As IEnumerable(Of ReportingFunctionDescriptionBase)
        Dim ret As List(Of ReportingFunctionDescriptionBase) = New List(Of ReportingFunctionDescriptionBase)

        ret.AddRange(GetMethods(Type))
        ret.AddRange(GetProperties(Type))

        Return ret
    End Function


    Private Shared Function GetMethods(ByVal parent As Type) As IEnumerable(Of ReportingFunctionDescription)
        Dim ret As List(Of ReportingFunctionDescription) = New List(Of ReportingFunctionDescription)
        ' Without DeclaredOnly, inherited public instance methods are returned as well, which is
        ' why the declaring-type test below is needed. Because FlattenHierarchy is not set, public
        ' static methods of base classes are not returned, only those declared on the type itself.
        For Each meth As System.Reflection.MethodInfo In parent.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance)
            ' Property accessors are skipped here because properties are described separately by
            ' GetProperties. The four Object method names are excluded by name alone, so any
            ' overload or redeclaration of these names on the scanned type is dropped too.
            ' Declaring types are compared by simple Name, so a type called Component or
            ' MarshalByRefObject in any namespace is excluded. BDEObjectBase`1 is the CLR name of
            ' a generic type with one type parameter.
            If Not meth.Name.StartsWith("get_") _
              AndAlso Not meth.Name.StartsWith("set_") _
              AndAlso meth.Name <> "Equals" _
              AndAlso meth.Name <> "GetHashCode" _
              AndAlso meth.Name <> "ToString" _
              AndAlso meth.Name <> "GetType" _
              AndAlso meth.DeclaringType.Name <> "MarshalByRefObject" _
              AndAlso meth.DeclaringType.Name <> "Component" _
              AndAlso meth.DeclaringType.Name <> "BDEObjectBase`1" Then

                ' Each overload yields its own description, so one method name can appear several
                ' times in the list.
                ret.Add(New ReportingFunctionDescription(meth))
            End If
        Next
        Return ret
    End Function

    Private Shared Function GetProperties(parent As Type) As IEnumerable(Of ReportingPropertyDescription)
        Dim ret As List(Of ReportingPropertyDescription) = New List(Of ReportingPropertyDescription)
        ' The same binding flags apply as for methods. A property is returned when it has at least
        ' one public accessor, and indexed properties are included.
        For Each prop As System.Reflection.PropertyInfo In parent.GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance)
            ' No name filter is needed here, since Object declares no public properties. Only
            ' members inherited from the three excluded base types are removed.
            If prop.DeclaringType.Name <> "MarshalByRefObject" _
                AndAlso prop.DeclaringType.Name <> "Component" _
                AndAlso prop.DeclaringType.Name <> "BDEObjectBase`1" Then

                ' Each property is wrapped once, however many accessors it has.
                ret.Add(New ReportingPropertyDescription(prop))
            End If
        Next
        Return ret
    End Function


#End Region


End Class
