' Manages print queues and prices public-printing jobs. Queue reads, saves and deletes go to a
' print-queue data-access object. Fee calculation reads a fee structure through a department
' data-access object and evaluates each fee formula with the ExpEval calculator. Both data-access
' objects are wrapped in Lazy, so each is built on the first touch of its Value and at most once
' per processor. The optional connection string stored by the constructor decides which
' data-access constructor runs at that moment.
Imports DocuProCommon
Imports DocuProCommon.Core
Imports ExpEval

Public Class PrintQueueProcessor


#Region " PRIVATE MEMBERS "

    ''' <summary>
    ''' Not ReadOnly because it is assigned in _InitializeDals instead of directly in a constructor,
    ''' and VB allows ReadOnly fields to be assigned only in constructors.
    ''' </summary>
    Private _printQueueDal As Lazy(Of SoldaZa.DAL.PrintQueueDal)
    Private _departmentDal As Lazy(Of SoldaZa.DAL.DepartmentDal)
    ''' <summary>
    ''' Stays Nothing when the parameterless constructor is used. It is read only later, when a Lazy
    ''' factory first runs.
    ''' </summary>
    Private ReadOnly _connectionString As String

#End Region

#Region " CONSTRUCTORS "
    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Public Sub New()
        _InitializeDals()
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Public Sub New(connectionString As String)
        ' Stored before the Lazy wrappers are created. The factories read it at first use, and
        ' because it is ReadOnly it cannot change between construction and that first use.
        _connectionString = connectionString
        _InitializeDals()
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Private Sub _InitializeDals()
        ' The lambda captures the processor itself, so the factory sees _connectionString as the
        ' constructor left it. A Lazy built from only a factory is thread-safe by default, so
        ' concurrent first calls still produce a single data-access object.
        _printQueueDal = New Lazy(Of SoldaZa.DAL.PrintQueueDal)(Function()
                                                                              Return _LoadPrintQueueDal()
                                                                          End Function)

        _departmentDal = New Lazy(Of SoldaZa.DAL.DepartmentDal)(Function()
                                                                              Return _LoadDepartmentDal()
                                                                          End Function)
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Private Function _LoadDepartmentDal() As SoldaZa.DAL.DepartmentDal
        ' Nothing, empty and whitespace-only connection strings all fall back to the parameterless
        ' data-access constructor. The same rule applies in _LoadPrintQueueDal.
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New SoldaZa.DAL.DepartmentDal()
        Else
            Return New SoldaZa.DAL.DepartmentDal(_connectionString)
        End If
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Private Function _LoadPrintQueueDal() As SoldaZa.DAL.PrintQueueDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New SoldaZa.DAL.PrintQueueDal()
        Else
            Return New SoldaZa.DAL.PrintQueueDal(_connectionString)
        End If
    End Function

#End Region

#Region " METHODS "

    'When the PublicPrintingWindow fires, we need to calculate the fee for the print job.
    Public Function CalculatePublicPrintingFeesForPrintJob(args As Arguments.CalculatePublicPrintingFeeArgs) As Decimal
        ' Running total over every document and fee item. It stays zero, and 0 is returned, when
        ' no fee structure is found.
        Dim publicPrintingFeeAmount As Decimal

        ' Looked up by both the public-printing department and the instrument in args. A Nothing
        ' result skips all pricing and leaves each document's PublicPrintingFeeAmount as it was.
        Dim feeStructure As POCO.FeeStructure = _departmentDal.Value.GetFeeStructureForDepartmentAndInstrument(args.PublicPrintingDepartmentId, args.PublicPrintingInstrumentId)

        'in order to use the expEval library...
        Dim expression As String
        ' One calculator instance is reused for every formula in the job.
        Dim ev As New mcCalc

        If Not feeStructure Is Nothing Then

            ' Every document is priced against the same fee items, and args.Certified applies to
            ' all documents alike.
            For Each itm As POCO.PrintingDocument In args.DocumentsToPrint
                Dim documentPrintingFee As Decimal = 0

                For Each fee As POCO.FeeItem In feeStructure.FeeItems
                    ' Token substitution on the formula text: [pages] becomes the document's page
                    ' count and [desc] is removed. For example, a 3-page document turns a formula
                    ' containing [pages] into one containing 3.
                    expression = fee.Formula.Replace("[pages]", itm.PagesToPrintCount.ToString()).Replace("[desc]", String.Empty)

                    ' The presence test is case-insensitive, while the replacements below target
                    ' the literal token [certified]. When certified, the token becomes 1=1.
                    ' Otherwise it becomes args.Certified.ToString(), which is False.
                    If expression.ToLower().Contains("certified") Then
                        If args.Certified Then
                            expression = expression.Replace("[certified]", "1=1")
                        Else
                            expression = expression.Replace("[certified]", args.Certified.ToString())
                        End If
                    End If

                    ' A blank expression adds 0 instead of being evaluated. Each result is added
                    ' both to the job total here and to the document's own fee on the next line.
                    ' For example, fee items evaluating to 1.50 and 0.75 give that document 2.25
                    ' and add 2.25 to the total.
                    publicPrintingFeeAmount += If(String.IsNullOrWhiteSpace(expression), 0, ev.evaluate(expression))
                    documentPrintingFee += If(String.IsNullOrWhiteSpace(expression), 0, ev.evaluate(expression))
                Next

                ' Writes the unrounded per-document fee back onto the caller's document object, so
                ' args.DocumentsToPrint carries the fee breakdown after the call.
                itm.PublicPrintingFeeAmount = documentPrintingFee
            Next

            'make sure we round to two decimal places
            publicPrintingFeeAmount = Decimal.Round(publicPrintingFeeAmount, 2)

        End If

        ' Only this total was rounded, using Decimal.Round's default round-half-to-even rule, so
        ' 2.345 becomes 2.34 and 2.355 becomes 2.36. Per-document amounts keep full precision, so
        ' their sum can differ from this total by a fraction of a cent.
        Return publicPrintingFeeAmount
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Sub DeletePrintQueue(printQueueId As Long)

        _printQueueDal.Value.DeletePrintQueue(printQueueId)

    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Sub DeletePrintQueueItem(printQueueItem As Entities.PrintQueueItemEntity)

        _printQueueDal.Value.DeletePrintQueueItem(printQueueItem)

    End Sub

    Public Function GetOpenPrintQueueEntity(userId As Integer, workstation As String) As Entities.PrintQueueEntity

        Dim retval As Entities.PrintQueueEntity
        retval = _printQueueDal.Value.GetOpenPrintQueueEntity(userId, workstation)

        ' When the data layer finds no open queue, a fresh empty entity is returned, so this
        ' method never returns Nothing. If that entity's PrintQueueID is 0, passing it to
        ' SavePrintQueueEntity inserts it instead of updating.
        If retval Is Nothing Then
            retval = New Entities.PrintQueueEntity()
        End If

        Return retval

    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetPrintQueue(printQueueId As Long) As Entities.PrintQueueEntity

        Return _printQueueDal.Value.GetPrintQueue(printQueueId)

    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetPrintQueues(criteria As Criteria.PrintQueueCriteria) As List(Of POCO.PrintQueue)

        Return _printQueueDal.Value.GetPrintQueues(criteria)

    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetPrintQueueItems(printQueueId As Long) As List(Of Entities.PrintQueueItemEntity)
        Return _printQueueDal.Value.GetPrintQueueItems(printQueueId)
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetPrintQueueTotal(printQueueId As Long) As Decimal
        Return _printQueueDal.Value.GetPrintQueueTotal(printQueueId)
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Function GetPrintQueueItemsRelatedToDocument(documentId As Integer) As List(Of Entities.PrintQueueItemEntity)
        Return _printQueueDal.Value.GetPrintQueueItemsRelatedToDocument(documentId)
    End Function


    Public Sub SavePrintQueueEntity(printQueueEntity As Entities.PrintQueueEntity)

        ' A PrintQueueID of 0 sends the entity to the add path. Any other value, including a
        ' negative one, goes to update.
        If printQueueEntity.PrintQueueID = 0 Then
            _printQueueDal.Value.AddPrintQueueEntity(printQueueEntity)
        Else
            _printQueueDal.Value.UpdatePrintQueueEntity(printQueueEntity)
        End If

    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Sub UpdatePrintQueue(printItem As POCO.PrintQueue)
        ' Takes the POCO.PrintQueue shape that GetPrintQueues returns, while
        ' UpdatePrintQueueEntity takes the entity shape.
        _printQueueDal.Value.UpdatePrintQueue(printItem)
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Sub UpdatePrintQueueEntity(printItem As Entities.PrintQueueEntity)

        _printQueueDal.Value.UpdatePrintQueueEntity(printItem)

    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustReferencesDataLayer)>
    Public Sub UpdatePrintQueueItem(printQueueItemEntity As Entities.PrintQueueItemEntity)

        _printQueueDal.Value.UpdatePrintQueueItemEntity(printQueueItemEntity)

    End Sub

#End Region

End Class
