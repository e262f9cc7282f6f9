Imports System.Data.Entity.Migrations
Imports DocuProCommon.POCO

Namespace Migrations
    Partial Public NotInheritable Class _2019_2_P6_1
        Inherits DbMigration
        Implements IDBUpdate

        ''' <summary>
        ''' Release string attached to the DBUpdate note this migration reports.
        ''' </summary>
        Private Const RELEASE_VERSION = "2019.2.0.0"

        ''' <summary>
        ''' Builds a new list on each read, holding one DBUpdate that pairs the description text
        ''' with RELEASE_VERSION.
        ''' </summary>
        Public ReadOnly Property UpdateDescriptions() As List(Of DBUpdate) Implements IDBUpdate.UpdateDescriptions
            Get
                Dim Updates As New List(Of DBUpdate)
                Updates.Add(New DBUpdate("Fixing 2nd issue with export profiles migration", RELEASE_VERSION))
                Return Updates
            End Get
        End Property

        ''' <summary>
        ''' Alters no tables; its note is reported under 2019.2.0.0 even though it follows the
        ''' 2019.3.0.0 steps.
        ''' </summary>
        Public Overrides Sub Up()

        End Sub

        ''' <summary>
        ''' Empty like Up, so rolling this migration back changes no schema.
        ''' </summary>
        Public Overrides Sub Down()
        End Sub
    End Class
End Namespace
