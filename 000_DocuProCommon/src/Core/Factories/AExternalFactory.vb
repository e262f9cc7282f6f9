Imports System.IO
Imports DocuProCommon.Enums

Namespace DocuProCommon.Core.Factories

    ''' <summary>
    ''' Sends one export file to an outside server under a file name, with a credential.
    ''' </summary>
    Public MustInherit Class AExternalFactory

        Protected ReadOnly _connectionString As String
        Protected ReadOnly _fileName As String
        Protected ReadOnly _credential As FTPCredential

        Protected Sub New(connectionString As String, fileName As String, credential As FTPCredential)
            _connectionString = connectionString
            _fileName = fileName
            _credential = credential
        End Sub

        ''' <summary>
        ''' Sends the whole content of the stream (whatever its position) as the factory's file.
        ''' </summary>
        Public MustOverride Function Send(data As MemoryStream, conversionType As ExternalFactoryConversionType, mode As FTPMode) As AExportResult

        ''' <summary>
        ''' A failed result carrying the exception's message.
        ''' </summary>
        Protected Shared Function _FailedResult(ex As Exception) As AExportResult
            Return New ExportResult With {.Successful = False, .Message = ex.Message, .ErrorMessages = New List(Of String) From {ex.Message}}
        End Function

    End Class

End Namespace
