Imports System.ComponentModel

Namespace DocuProCommon.Enums

    ''' <summary>
    ''' Dashboard widget catalogs; the Description is the WidgetCatalog.Name the migrations insert
    ''' and match.
    ''' </summary>
    Public Enum WidgetCatalogs
        <Description("DocuPro")>
        DocuPro = 1
        <Description("eRecording")>
        eRecording = 2
    End Enum

End Namespace
