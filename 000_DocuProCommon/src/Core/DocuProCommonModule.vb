Imports Microsoft.Practices.Prism.Events

Namespace DocuProCommon.Core

    ''' <summary>
    ''' Holds what the whole program shares in one process: the event aggregator.
    ''' </summary>
    Public Module DocuProCommonModule

        Private ReadOnly _docuProEventAggregator As IEventAggregator = New EventAggregator()

        ''' <summary>
        ''' The one event aggregator of the process, through which progress and cancel events travel.
        ''' </summary>
        Public ReadOnly Property DocuProEventAggregator As IEventAggregator
            Get
                Return _docuProEventAggregator
            End Get
        End Property

    End Module

End Namespace
