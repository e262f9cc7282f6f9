' Places a stamp of a given type on a page of a document, using top, left, height and width as
' Double values. It also carries LowestSequece and read-only TempText.
Imports ERecordingModule.Domain
Imports System.Configuration.ConfigurationManager
Imports ERecordingModule.TypeDefinition

Public Interface IRelatedStamp

    Property StampType As String
    Property Top As Double
    Property Left As Double
    Property Height As Double
    Property Width As Double
    Property DocumentSequence As Integer
    Property PageNumber As Integer
    Property LowestSequece As Integer
    ReadOnly Property TempText As String

End Interface
