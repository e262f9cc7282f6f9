' Stand-in for the county's or vendor's e-recording web service: keeps the submitted PRIA packages in memory,
' records or rejects each against the document types it holds, and answers from what it keeps.
' Start it with New ServiceHost(New RecorderService(userName, password)).Open(); the endpoints come from
' the host's App.config (system.serviceModel/services, service name ERecordingService.RecorderService).
Imports System.ServiceModel

''' <summary>One service behind the five contracts; every endpoint sees the same packages.</summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class RecorderService
  Implements IERecordingPlugin, IERecording, IERecordingAlternate, ILegacyERecording, ILegacyERecordingAlternate

#Region "Member Variables."

  ''' <summary>Recording fee of each document type the recorder accepts.</summary>
  Private ReadOnly _fees As New Dictionary(Of String, Decimal) From {{"Deed", 15.0D}, {"Mortgage", 25.0D}, {"Release", 10.0D}, {"Assignment", 12.0D}}

  ''' <summary>Status and package (as recorded or rejected) by package id.</summary>
  Private ReadOnly _packages As New Dictionary(Of String, Tuple(Of String, String))

  ''' <summary>The one account the contracts with credentials accept.</summary>
  Private ReadOnly _userName As String
  Private ReadOnly _password As String

  Private _lastRecordingNumber As Integer

#End Region

  ''' <summary>Creates the service for one account.</summary>
  Public Sub New(ByVal userName As String, ByVal password As String)
    _userName = userName
    _password = password
  End Sub

#Region "Operations without credentials."

  ''' <summary>Reviews the package at once: each PRIA_DOCUMENT of a known _Type gets a recording number and fee, else the package is rejected.</summary>
  Public Function SubmitPackage(ByVal priaPackage As String) As String Implements IERecording.SubmitPackage, ILegacyERecording.SubmitPackage
    Dim package = XDocument.Parse(priaPackage)
    Dim documents = package.Descendants("PRIA_DOCUMENT").ToList()
    Dim unknown = documents.FirstOrDefault(Function(d) Not _fees.ContainsKey(If(CStr(d.Attribute("_Type")), String.Empty)))
    SyncLock _packages
      Dim status = "Recorded"
      If documents.Count = 0 OrElse unknown IsNot Nothing Then
        status = "Rejected"
        package.Root.Add(New XElement("REJECTION", New XAttribute("_Reason",
          If(unknown Is Nothing, "The package holds no PRIA_DOCUMENT.", $"Document type '{CStr(unknown.Attribute("_Type"))}' is not recorded here."))))
      Else
        For Each document In documents
          _lastRecordingNumber += 1
          document.SetAttributeValue("_RecordingNumber", $"{Date.Today.Year}{_lastRecordingNumber:D6}")
          document.SetAttributeValue("_RecordingFee", _fees(CStr(document.Attribute("_Type"))))
        Next
      End If
      Dim packageId = (_packages.Count + 1).ToString("D6")
      _packages(packageId) = Tuple.Create(status, package.ToString())
      Return packageId
    End SyncLock
  End Function

  Public Function GetStatus(ByVal packageId As String) As String Implements IERecording.GetStatus, ILegacyERecording.GetStatus
    Return _Find(packageId, Nothing).Item1
  End Function

  Public Function RetrieveRecordedPackage(ByVal packageId As String) As String Implements IERecording.RetrieveRecordedPackage, ILegacyERecording.RetrieveRecordedPackage
    Return _Find(packageId, "Recorded").Item2
  End Function

  Public Function RetrieveRejectedPackage(ByVal packageId As String) As String Implements IERecording.RetrieveRejectedPackage, ILegacyERecording.RetrieveRejectedPackage
    Return _Find(packageId, "Rejected").Item2
  End Function

  Public Function GetDocumentTypes() As String Implements IERecording.GetDocumentTypes, ILegacyERecording.GetDocumentTypes
    Return New XElement("DocumentTypes", _fees.Keys.Select(Function(t) New XElement("DocumentType", New XAttribute("Name", t)))).ToString()
  End Function

  Public Function GetDocumentTypesWithFees() As String Implements IERecording.GetDocumentTypesWithFees, ILegacyERecording.GetDocumentTypesWithFees
    Return New XElement("DocumentTypes", _fees.Select(Function(f) New XElement("DocumentType", New XAttribute("Name", f.Key), New XAttribute("Fee", f.Value)))).ToString()
  End Function

#End Region

#Region "Operations with credentials."

  Public Function SubmitPackage(ByVal priaPackage As String, ByVal userName As String, ByVal password As String) As String Implements IERecordingPlugin.SubmitPackage, IERecordingAlternate.SubmitPackage, ILegacyERecordingAlternate.SubmitPackage
    _Authorize(userName, password)
    Return SubmitPackage(priaPackage)
  End Function

  Public Function GetStatus(ByVal packageId As String, ByVal userName As String, ByVal password As String) As String Implements IERecordingPlugin.GetStatus, IERecordingAlternate.GetStatus, ILegacyERecordingAlternate.GetStatus
    _Authorize(userName, password)
    Return GetStatus(packageId)
  End Function

  Public Function RetrieveRecordedPackage(ByVal packageId As String, ByVal userName As String, ByVal password As String) As String Implements IERecordingPlugin.RetrieveRecordedPackage, IERecordingAlternate.RetrieveRecordedPackage, ILegacyERecordingAlternate.RetrieveRecordedPackage
    _Authorize(userName, password)
    Return RetrieveRecordedPackage(packageId)
  End Function

  Public Function RetrieveRejectedPackage(ByVal packageId As String, ByVal userName As String, ByVal password As String) As String Implements IERecordingPlugin.RetrieveRejectedPackage, IERecordingAlternate.RetrieveRejectedPackage, ILegacyERecordingAlternate.RetrieveRejectedPackage
    _Authorize(userName, password)
    Return RetrieveRejectedPackage(packageId)
  End Function

  Public Function GetDocumentTypes(ByVal userName As String, ByVal password As String) As String Implements IERecordingPlugin.GetDocumentTypes, IERecordingAlternate.GetDocumentTypes, ILegacyERecordingAlternate.GetDocumentTypes
    _Authorize(userName, password)
    Return GetDocumentTypes()
  End Function

  Public Function GetDocumentTypesWithFees(ByVal userName As String, ByVal password As String) As String Implements IERecordingPlugin.GetDocumentTypesWithFees, IERecordingAlternate.GetDocumentTypesWithFees, ILegacyERecordingAlternate.GetDocumentTypesWithFees
    _Authorize(userName, password)
    Return GetDocumentTypesWithFees()
  End Function

  ''' <summary>Whether the account is the one this service accepts.</summary>
  Public Function CanConnect(ByVal userName As String, ByVal password As String) As Boolean Implements IERecordingPlugin.CanConnect
    Return userName = _userName AndAlso password = _password
  End Function

#End Region

#Region "Private Methods."

  Private Sub _Authorize(ByVal userName As String, ByVal password As String)
    If Not CanConnect(userName, password) Then Throw New FaultException("Access denied.")
  End Sub

  ''' <summary>The status and package of the id; a fault when unknown or, with a status given, in another status.</summary>
  Private Function _Find(ByVal packageId As String, ByVal status As String) As Tuple(Of String, String)
    Dim package As Tuple(Of String, String) = Nothing
    SyncLock _packages
      If Not _packages.TryGetValue(If(packageId, String.Empty), package) Then Throw New FaultException($"Unknown package '{packageId}'.")
    End SyncLock
    If status IsNot Nothing AndAlso package.Item1 <> status Then Throw New FaultException($"Package '{packageId}' is {package.Item1}.")
    Return package
  End Function

#End Region

End Class
