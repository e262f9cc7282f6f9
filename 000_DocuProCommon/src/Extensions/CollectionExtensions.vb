Imports System.Runtime.CompilerServices

Namespace DocuProCommon.Extensions

    ''' <summary>
    ''' Collection helpers used as extension methods.
    ''' </summary>
    Public Module CollectionExtensions

        ''' <summary>
        ''' Adds every item to the collection (as List.AddRange does), such as an entity's navigation collection.
        ''' </summary>
        <Extension()>
        Public Sub AddRange(Of T)(collection As ICollection(Of T), items As IEnumerable(Of T))
            For Each item In items
                collection.Add(item)
            Next
        End Sub

    End Module

End Namespace
