' Wraps a MaterialConfig-related model, usually a DataRow, together with the MaterialConfig it
' belongs to. ToString picks the row's text column by that config's LanguageID, and Delete removes
' the row only when it has no child rows.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.ComponentModel
Imports SeldaRio.BatchXpert.DataBase
''' <summary>
''' ViewModelBase for MaterialConfig Relevant Models
''' </summary>
Public MustInherit Class MaterialConfigViewModelBase(Of ModelType)
    Inherits TypedViewModelBase(Of ModelType)
    Implements IDeleteable

    Public ReadOnly Property MaterialConfig As MaterialConfig

    Sub New(Model As ModelType, MaterialConfig As MaterialConfig)
        MyBase.New(Model)
        _MaterialConfig = MaterialConfig
    End Sub

    Public Overrides Function ToString() As String
        Dim drModle As DataRow = TryCast(Model, DataRow)
        ' Only TEXT_0 is checked, so TEXT_1 and TEXT_2 must exist too; non-rows and tables without
        ' TEXT_0 use the base resource text.
        If drModle IsNot Nothing AndAlso drModle.Table.Columns.Contains("TEXT_0") Then
            Select Case _MaterialConfig.LanguageID
                Case EnumLanguageID.Lang1
                    Return drModle("TEXT_1").ToString
                Case EnumLanguageID.Lang2
                    Return drModle("TEXT_2").ToString
                Case Else
                    Return drModle("TEXT_0").ToString
            End Select
        Else
            Return MyBase.ToString
        End If
    End Function
    Public Overridable Sub Delete() Implements IDeleteable.Delete
        Dim dr As DataRow = TryCast(Model, DataRow)

        'Check for existing ChildElements
        For Each rel As DataRelation In dr.Table.ChildRelations
            ' Any child row in any child relation throws before dr.Delete runs, so the row stays
            ' unchanged.
            If dr.GetChildRows(rel).Length > 0 Then
                Throw New InvalidOperationException(New System.Resources.ResourceManager("BatchXpert_Material_Management.ViewModelTexts", Me.GetType.Assembly).GetString("ChildElementsExisting.Text"))
            End If
        Next

        'Delete Model
        dr.Delete()
    End Sub

End Class
