Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration

''' <summary>
''' A trend series for one recipe parameter at one step. ParameterID is matched against
''' BC_PARAMS.ID.
''' </summary>
Public Class BDETrendParameterItem : Inherits BDETrendItemBase
    Public Property ParameterID As Integer
        Get
            Return _ParameterID
        End Get
        Set(value As Integer)
            _ParameterID = value
            _Parameter = Nothing
            ' This setter raises "Name", and the tree node rebuilds its label from ToString on any
            ' change. Since ToString includes the parameter's names, a new ID also updates the
            ' label.
            OnPropertyChanged("Name")
        End Set
    End Property
    Private _ParameterID As Integer
    Public Property StepNo As Integer
        Get
            Return _StepNo
        End Get
        Set(value As Integer)
            ' StepNo raises no notification, so a tree node keeps its current label when the step
            ' changes.
            _StepNo = value
        End Set
    End Property
    Private _StepNo As Integer

    Public ReadOnly Property Parameter As Parameter
        Get
            ' The parameter is loaded lazily through a new BatchConfig. It is reloaded after
            ' ParameterID changes.
            If _Parameter Is Nothing Then _Parameter = Parameter.GetParameter(New SeldaRio.BatchXpert.DataBase.BatchConfig, ParameterID)
            Return _Parameter
        End Get
    End Property
    Private _Parameter As Parameter


    ''' <summary>
    ''' GetValues runs two queries. The first resolves the parameter's number, phase number and
    ''' class number from the configuration database. The second reads the matching recorded values
    ''' from the BDE database, ordered by time.
    ''' </summary>
    Public Overrides Function GetValues(BDETrendItemLoader As BDETrendItemLoader) As System.Collections.Generic.List(Of BDETrendValue)
        Dim Selstring As New XElement("String")
        Selstring.Add(<![CDATA[ SELECT        BC_PARAMS.ID, BC_PARAMS.NO, BC_PARAMS.BC_PHASE_ID, BC_PHASES.NO AS Phase_No, BC_CLASSES.NO AS Class_No, BC_CLASSES.BC_AREA_NO AS Area_No
                                        FROM            BC_PARAMS INNER JOIN
                                                                 BC_PHASES ON BC_PARAMS.BC_PHASE_ID = BC_PHASES.ID INNER JOIN
                                                                 BC_CLASSES ON BC_PHASES.BC_CLASS_NO = BC_CLASSES.NO
                                        WHERE        (BC_PARAMS.ID = @ParamID)
                             ]]>)
        Dim sqlcmd As New SqlClient.SqlCommand(Selstring, BDETrendItemLoader.BatchConfig.SQLConnection)
        sqlcmd.Parameters.Add("@ParamID", SqlDbType.Int).Value = Me.ParameterID
        Dim da As New SqlDataAdapter(sqlcmd)
        Dim dtplant As New DataTable
        da.Fill(dtplant)
        ' An unknown ParameterID returns an empty list rather than failing.
        If dtplant.Rows.Count = 0 Then Return New List(Of BDETrendValue)

        Dim strBDEValues As New XElement("String")
        strBDEValues.Add(<![CDATA[SELECT        BDE_VAL_PARAM.PARAM_VAL, BDE_VAL_PARAM.PARAM_NO, BDE_VAL.PHASE_NO, BDE_VAL.TIME_ID, BDE_UNIT.CLASS_NO, BDE_CHARGE.AREA_NO, 
                                                                 BDE_CHARGE.PROG_NO, BDE_CHARGE.CHARGE,BDE_CHARGE.TIME_ID as BatchTime, BDE_VAL.STEP_NO, BDE_VAL.INFO_ID
                                        FROM            BDE_VAL_PARAM INNER JOIN
                                                                 BDE_VAL ON BDE_VAL_PARAM.BDE_VAL_ID = BDE_VAL.ID INNER JOIN
                                                                 BDE_UNIT ON BDE_VAL.BDE_UNIT_ID = BDE_UNIT.ID INNER JOIN
                                                                 BDE_CHARGE ON BDE_UNIT.BDE_CHARGE_PRID = BDE_CHARGE.PRID
                                        WHERE        (BDE_UNIT.CLASS_NO = @ClassNo) AND (BDE_VAL.TIME_ID BETWEEN @StartTime AND @EndTime) AND (BDE_CHARGE.CHARGE BETWEEN @StartBatchNo AND @EndBatchNo) AND (BDE_VAL.PHASE_NO = @PhaseNo) AND 
                                                                 (BDE_VAL_PARAM.PARAM_NO = @ParamNo) AND (BDE_CHARGE.PROG_NO = @ProgNo) AND (BDE_VAL.STEP_NO = @StepNo) AND (BDE_VAL.INFO_ID = @InfoID)
                                        Order By     BDE_VAL.TIME_ID
                ]]>)
        ' This second command runs on the BDE connection, not the configuration connection.
        sqlcmd = New SqlClient.SqlCommand(strBDEValues, BDETrendItemLoader.BDE.SQLConnection)
        sqlcmd.Parameters.Add("@ClassNo", SqlDbType.Int).Value = dtplant.Rows(0)("Class_No")
        ' The filter bounds are inclusive through BETWEEN. With the default filter, only values
        ' from the last 90 days with batch numbers 0 through 100000 are returned.
        sqlcmd.Parameters.Add("@StartTime", SqlDbType.DateTime).Value = Filter.StartTime
        sqlcmd.Parameters.Add("@EndTime", SqlDbType.DateTime).Value = Filter.EndTime
        sqlcmd.Parameters.Add("@StartBatchNo", SqlDbType.Int).Value = Filter.StartBatchNo
        sqlcmd.Parameters.Add("@EndBatchNo", SqlDbType.Int).Value = Filter.EndBatchNo
        sqlcmd.Parameters.Add("@PhaseNo", SqlDbType.Int).Value = dtplant.Rows(0)("Phase_No")
        sqlcmd.Parameters.Add("@ProgNo", SqlDbType.Int).Value = Me.ProgramNo
        sqlcmd.Parameters.Add("@ParamNo", SqlDbType.Int).Value = dtplant.Rows(0)("NO")
        sqlcmd.Parameters.Add("@StepNo", SqlDbType.Int).Value = Me.StepNo
        ' INFO_ID is fixed at 1, so rows with any other INFO_ID are never returned.
        sqlcmd.Parameters.Add("@InfoID", SqlDbType.Int).Value = 1


        da = New SqlDataAdapter(sqlcmd)
        Dim dtBDEValue As New DataTable
        da.Fill(dtBDEValue)

        Dim rslt As New List(Of BDETrendValue)

        For Each bderow As DataRow In dtBDEValue.Rows
            ' Each row becomes one point that refers back to this item. Time is the value's own
            ' TIME_ID, and BatchStartTime is the batch's TIME_ID.
            rslt.Add(New BDETrendValue With {.BDETrendItem = Me, .Time = bderow("TIME_ID"), .Value = bderow("PARAM_VAL"), .BatchNo = bderow("CHARGE"), .BatchStartTime = bderow("BatchTime")})
        Next

        Return rslt
    End Function

    Public Overrides Function ToString() As String
        ' When Name is blank, the label is the base label followed by the names of Parameter's
        ' parent's parent, its parent, and the parameter itself.
        If String.IsNullOrWhiteSpace(Name) Then Return MyBase.ToString() & ": " & Parameter.Parent.Parent.Name & ": " & Parameter.Parent.Name & ": " & Parameter.Name
        Return Name
    End Function
End Class


''' <summary>
''' This tree node stores one parameter item in Tag. It rebuilds its text from ToString whenever the
''' item raises PropertyChanged.
''' </summary>
Public Class BDETrendTreeItem : Inherits TreeNode
    Public Sub New(BDETrendItem As BDETrendParameterItem)
        Me.Tag = BDETrendItem
        Me.Text = BDETrendItem.ToString
        Me.ImageKey = "Value"
        Me.SelectedImageKey = Me.ImageKey
        AddHandler BDETrendItem.PropertyChanged, AddressOf OnPropertyChanged
    End Sub

    Public ReadOnly Property BDETrendItem As BDETrendParameterItem
        Get
            Return Me.Tag
        End Get
    End Property

    Private Sub OnPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        Me.Text = BDETrendItem.ToString
    End Sub
End Class
