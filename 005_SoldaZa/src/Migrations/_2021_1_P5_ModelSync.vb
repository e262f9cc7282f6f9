' Defines an Entity Framework 6 migration whose Up and Down are empty, so applying it changes no
' schema. EF still records its Id in the migration history, and its stored Target snapshot becomes
' the model that later changes are compared against. UpdateDescriptions still reports a "Patch
' migration model sync" entry under RELEASE_VERSION.
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports SoldaZa.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
<System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.4.0")>
Public NotInheritable Class _2021_1_P5_ModelSync
            Inherits DbMigration
        Implements Infrastructure.IMigrationMetadata
Implements IDBUpdate

    Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(_2021_1_P5_ModelSync))
    Private Const RELEASE_VERSION As String = "2021.1.5.0"
    Public ReadOnly Property UpdateDescriptions As System.Collections.Generic.List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
        Get
            Dim lst As New List(Of DBUpdate)
            lst.Add(New DBUpdate("Patch migration model sync" , RELEASE_VERSION))
            Return lst
        End Get

    End Property

    ''' <summary>
    ''' No operations run here. The migration exists only to record a new model snapshot.
    ''' </summary>
    Public Overrides Sub Up()
    End Sub
    
    Public Overrides Sub Down()
    End Sub
    Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
        Get
            ' This Id sorts after both 2021.2 migrations' Ids even though its RELEASE_VERSION is
            ' lower, so EF applies it last of the three.
            Return "202103120510342_2021_1_P5_ModelSync"
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
        Get
            Return Resources.GetString("Target")
        End Get
    End Property
End Class

End Namespace
