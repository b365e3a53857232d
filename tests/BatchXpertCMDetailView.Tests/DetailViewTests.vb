Imports System.Reflection
Imports BatchXpert_CM_Detail_View

Public Class DetailViewTests
    Implements IClassFixture(Of BatchConfigFixture)

    Private ReadOnly _Db As BatchConfigFixture

    Public Sub New(db As BatchConfigFixture)
        _Db = db
    End Sub

    ''' <summary>Gives the program the command line args (Cmd reads it once).</summary>
    Private Shared Sub SetCommandLine(ParamArray args As String())
        ' Replaces the cached instance in Cmd's private static _Instance with one built by its
        ' single non-public constructor from these arguments, so each test opens the dialog with
        ' its own command line; Single throws unless there is exactly one such constructor.
        Dim ctor As ConstructorInfo = GetType(Cmd).GetConstructors(BindingFlags.Instance Or BindingFlags.NonPublic).Single()
        GetType(Cmd).GetField("_Instance", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, ctor.Invoke({CType(args, IEnumerable(Of String))}))
    End Sub

    Private Shared Function Field(Of T)(o As Object, name As String) As T
        ' Reads a public or non-public instance field by name; a wrong name leaves GetField with
        ' Nothing and the call fails with a NullReferenceException.
        Return CType(o.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(o), T)
    End Function

    <Fact>
    Public Sub OpensTheModuleItsArgumentsNameAndSavesAnEdit()
        SetCommandLine("/User=engineer", "/TableName=BC_ACT", "/NO=1", "/PLC=1")
        Using dialog As New DataBaseDetailViewDialog()
            dialog.Show()
            ' Lets the messages queued by Show, among them the form's Load, be handled before the
            ' test reads the dialog's fields.
            Application.DoEvents()
            Dim view As ControlModuleView = Field(Of ControlModuleView)(dialog, "_ControlModuleViewvb1")
            Dim save As ToolStripButton = Field(Of ToolStripButton)(dialog, "_ToolStripButtonSave")
            Assert.Equal("Valve 1", view.DataRow("TEXT_0"))
            Assert.True(view.Enabled)

            Dim text As TextBox = Field(Of TextBox)(view, "_tEXT_0TextBox")
            text.Text = "Inlet valve"
            ' Pushes the text into the bound row now instead of when the box is validated; the
            ' assertion below expects Save enabled only after this write.
            text.DataBindings("Text").WriteValue()
            Assert.True(save.Enabled)
            save.PerformClick()

            ' Reads the row back through the fixture's own connection, so a pass means the click
            ' stored the edit in the database.
            Assert.Equal("Inlet valve", _Db.Scalar("SELECT TEXT_0 FROM BC_ACT WHERE BC_PLC_NO = 1 AND NO = 1"))
        End Using
    End Sub

    <Fact>
    Public Sub LoggingOutAfterAnEditDisablesSave()
        SetCommandLine("/User=engineer", "/TableName=BC_ACT", "/NO=1", "/PLC=1")
        Using dialog As New DataBaseDetailViewDialog()
            dialog.Show()
            Application.DoEvents()
            Dim text As TextBox = Field(Of TextBox)(Field(Of ControlModuleView)(dialog, "_ControlModuleViewvb1"), "_comment_textBox")
            text.Text = "checked"
            text.DataBindings("Text").WriteValue()
            Dim save As ToolStripButton = Field(Of ToolStripButton)(dialog, "_ToolStripButtonSave")
            Assert.True(save.Enabled)

            Field(Of ToolStripButton)(dialog, "_ToolStripButtonLogout").PerformClick()
            ' After logout the same button must no longer be enabled, although the edit is still
            ' pending.
            Assert.False(save.Enabled)
        End Using
    End Sub
End Class
