' Supplies a test package provider and a fixed workflow-configuration string. The provider
' overrides APackageProvider members, and apart from GetPackagesForQueue, which passes through to
' GetAll, every override has an empty body. So each function returns its type's default (Nothing,
' False or 0), and each Sub does nothing. WorkflowOptionsTest shares no state with the provider.
Imports ERecordingModule.DataAccess.NonPersistent
Imports ERecordingModule.Domain
Imports System.Diagnostics.Contracts
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel
Imports Utilities
Imports ERecordingModule.DataAccess
Imports Utilities.Contract
Imports ERecordingModule.TypeDefinition


Namespace DataAccess.Test
    Partial Friend Class PackageTestProvider
        Inherits DataAccess.APackageProvider

        Public Overrides Function IsPackageNewSubmission(packageNumber As String, vendorCode As String) As Boolean

        End Function

        Public Overrides Function GetAll(type As TypeDefinition.ProcessType) As IEnumerable(Of IRequestPackage)

        End Function

        Public Overloads Overrides Function GetPackagesForQueue(filter As Domain.PackageFilter) As IEnumerable(Of IRequestPackage)

            ' The filter is ignored, and only NoXML packages from GetAll are requested. DirectCast
            ' succeeds only if that result is Nothing or really implements IList(Of
            ' IRequestPackage). GetAll as written returns Nothing, so this returns Nothing too.
            Return DirectCast(GetAll(ProcessType.NoXML), IList(Of IRequestPackage))

        End Function

        Public Overrides Function RetrievePackageFromStorage(packageId As Integer) As IRequestPackage

        End Function

        Public Overrides Function SaveNewlySubmittedPackage(ByVal package As IRequestPackage) As Boolean

        End Function

        Public Overrides Function SaveXmlFileInformation(package As IRequestPackage, archiver As Domain.PackageFileArchive) As Boolean

        End Function


        Public Overrides Sub PurgePackage(requestPackage As IRequestPackage)

        End Sub

        Public Overrides Function GetSinglePackageForQueue(packageId As Int32) As IRequestPackage

        End Function

        Public Overrides Function IsPackageStatusReceived(ePackageId As Integer) As Boolean

        End Function

        Public Overrides Function RetrievePendingPackageCount() As Integer

        End Function

        Public Overrides Function UserHasUncheckedPackages(userId As Integer) As Boolean

        End Function


        ''' <summary>
        ''' Second overload of the pending count. The request parameter defaults to Nothing, so
        ''' callers can pass just the user ID.
        ''' </summary>
        Public Overrides Function RetrievePendingPackageCount(userID As Integer, Optional request As IRequestPackage = Nothing) As Integer

        End Function

        Public Overrides Function GetStartingWorkflowId(package As IRequestPackage) As Integer

        End Function

        Public Overrides Function ResetPackage(package As IRequestPackage) As Integer

        End Function

        Public Overrides Sub VoidedReceiptPackageProcess(receiptId As Integer)

        End Sub
    End Class
End Namespace

Namespace DataAccess.Test
    Friend Class WorkflowOptionsTest

        Public Shared Function GetEnabledWorkflows() As String
            ' A VB XML literal with a declaration produces an XDocument, and its ToString output
            ' omits the declaration line. The markup enables one workflow with one step, Create
            ' Receipt, at Order 1, and names that step's class by its full type name.
            Dim result = <?xml version="1.0" encoding="utf-8"?>
                         <Workflows>
                             <Workflow name="Process License">
                                 <Step name="Create Receipt">
                                     <Instance>ERecordingModule.Workflow.CreateReceipt</Instance>
                                     <Order>1</Order>
                                     <Enabled>True</Enabled>
                                 </Step>
                             </Workflow>
                         </Workflows>

            Return result.ToString

        End Function

    End Class
End Namespace
