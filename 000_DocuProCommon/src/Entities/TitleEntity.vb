Namespace DocuProCommon.Entities

    ''' <summary>
    ''' A row of the Titles table.
    ''' </summary>
    Public Class TitleEntity

        ''' <summary>
        ''' TitleId is the non-nullable key; TitleLienEntity and TitleEventLogEntity each carry a
        ''' nullable TitleId of the same Integer type.
        ''' </summary>
        Public Property TitleId As Integer
        Public Property Number As String
        Public Property TypeCode As String
        ''' <summary>
        ''' Paired fields such as Color1 and Color2 or Make1 and Make2 hold plain strings, not ids
        ''' of the TitleColor or TitleMake lookup rows, so nothing here ties them to those tables.
        ''' </summary>
        Public Property Color1 As String
        Public Property Color2 As String
        Public Property Make1 As String
        Public Property Make2 As String
        Public Property Body As String
        Public Property Model As String
        Public Property VIN As String
        Public Property State As String
        Public Property Country As String
        Public Property OwnerName As String
        Public Property OwnerName2 As String
        Public Property OwnerAddress1 As String
        Public Property OwnerAddress2 As String
        Public Property OwnerCity As String
        Public Property OwnerState As String
        Public Property OwnerZip As String
        Public Property SellerName As String
        Public Property SellerAddress1 As String
        Public Property SellerAddress2 As String
        Public Property SellerCity As String
        Public Property SellerState As String
        Public Property SellerZip As String
        Public Property PriorTitleNumber As String
        ''' <summary>
        ''' OdometerFlag is a free string, and OdometerRead further down is also a string, so
        ''' mileage is not held as a number in this class.
        ''' </summary>
        Public Property OdometerFlag As String
        Public Property SalesTaxNumber As String
        Public Property Branded As String
        Public Property Notes1 As String
        Public Property Notes2 As String
        Public Property Notes3 As String
        Public Property CancelledDescription As String
        Public Property RefundFlag As String
        Public Property DuplicateNumber As String
        Public Property InLieuOfNumber As String
        Public Property Trust1 As String
        Public Property Trust2 As String
        Public Property Trust3 As String
        Public Property Trust4 As String
        Public Property BrandAlpha As String
        Public Property Comments1 As String
        Public Property Comments2 As String
        Public Property Comments3 As String
        Public Property ReturnToName As String
        Public Property ReturnToAddress1 As String
        Public Property ReturnToAddress2 As String
        Public Property ReturnToAddress3 As String
        Public Property ReturnToCity As String
        Public Property ReturnToState As String
        Public Property ReturnToZip As String
        Public Property ReturnToPhone As String
        Public Property VesselType As String
        Public Property HullType As String
        Public Property PropType As String
        Public Property EngineType As String
        Public Property PhoneNumber As String
        Public Property SellerName2 As String
        Public Property InspectionType As String
        Public Property SurrenderReason As String
        Public Property JTWROSConjunction As String
        ''' <summary>
        ''' From here most values switch to nullable types, so Nothing means not entered; Year is
        ''' Integer?, and FactoryPrice, Fee and NoCharge are Decimal?.
        ''' </summary>
        Public Property IssueDate As DateTime?
        Public Property Year As Integer?
        Public Property IsNew As Boolean?
        Public Property FactoryPrice As Decimal?
        Public Property PurchaseDate As DateTime?
        Public Property OdometerRead As String
        Public Property DamageDisclose As Boolean?
        Public Property Fee As Decimal?
        Public Property VINInspect As Boolean?
        Public Property JTWROS As Boolean?
        ''' <summary>
        ''' Released, Cancelled, Paid and Surrendered each have their own nullable date-time, and
        ''' nothing here keeps a flag and its timestamp in step, so code that sets one must set the
        ''' other.
        ''' </summary>
        Public Property Released As Boolean?
        Public Property ReleasedDateTime As DateTime?
        Public Property Weight As String
        Public Property Cancelled As Boolean?
        Public Property CancelledDateTime As DateTime?
        Public Property EnteredDateTime As DateTime?
        Public Property Paid As Boolean?
        Public Property PaidDateTime As DateTime?
        Public Property PaidBy As String
        Public Property ReceiptId As Integer?
        ''' <summary>
        ''' BrandCode is a String, BrandCodeId below is an Integer?, and TitleBrandEntity is a
        ''' separate object reference, so the three are set independently.
        ''' </summary>
        Public Property BrandCode As String
        Public Property GUIComments As String
        Public Property DocumentId As Integer?
        Public Property ReturnedByMail As Boolean?
        Public Property ReturnedInPerson As Boolean?
        Public Property NoCharge As Decimal?
        Public Property ReturnDate As DateTime?
        Public Property IssuedBy As String
        ''' <summary>
        ''' SellerCustomerId and ReturnToCustomerId are nullable Integer links kept alongside the
        ''' free-text Seller and ReturnTo name and address strings above, which are not derived from
        ''' them here.
        ''' </summary>
        Public Property SellerCustomerId As Integer?
        Public Property ReturnToCustomerId As Integer?
        Public Property Surrendered As Boolean?
        Public Property SurrenderDateTime As DateTime?
        Public Property LastModDateTime As DateTime?
        ''' <summary>
        ''' VINValidationResponse is the only non-nullable enum field, so a new instance holds the
        ''' enum's value 0 until assigned.
        ''' </summary>
        Public Property VINValidationResponse As DocuProCommon.Enums.VINTelligenceReturnCodes
        Public Property BrandCodeId As Integer?

        ''' <summary>
        ''' Overridable reference to the brand row; nothing in this class assigns it or matches it
        ''' to BrandCodeId, so it is Nothing until set.
        ''' </summary>
        Public Overridable Property TitleBrandEntity As TitleBrandEntity

    End Class

End Namespace
