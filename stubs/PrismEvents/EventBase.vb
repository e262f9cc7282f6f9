' Stand-in for Prism's EventBase (Microsoft.Practices.Prism.Events), which no registry serves.
Namespace Microsoft.Practices.Prism.Events

    ''' <summary>
    ''' The base of every event the aggregator hands out.
    ''' </summary>
    Public MustInherit Class EventBase

    End Class

End Namespace
