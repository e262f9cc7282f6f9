' Declares a contract for supplying a list of DBUpdate records.
Namespace Migrations
Public Interface IDBUpdate
    ''' <summary>
    ''' Only the getter is declared; the returned List stays mutable.
    ''' </summary>
    ReadOnly Property UpdateDescriptions As List(Of DocuProCommon.POCO.DBUpdate)
End Interface
End Namespace
