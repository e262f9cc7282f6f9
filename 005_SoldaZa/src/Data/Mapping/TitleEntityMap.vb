Imports System.Data.Entity.ModelConfiguration
Imports System.Diagnostics.CodeAnalysis
Imports DocuProCommon.Entities

Namespace Data.Mapping
    ''' <summary>
    ''' Entity Framework mapping for TitleEntity onto the Titles table. All configuration is
    ''' declared in the constructor. Nothing here reads or writes data.
    ''' </summary>
    Public Class TitleEntityMap
        Inherits EntityTypeConfiguration(Of TitleEntity)

        ''' <summary>
        ''' The constructor only declares the mapping, so it is excluded from coverage.
        ''' </summary>
        <ExcludeFromCodeCoverage()>
        Public Sub New()

            'Primary Key
            HasKey(Function(t) t.TitleId)

            ' Properties
            Me.Property(Function(t) t.Number) _
                .HasMaxLength(20)
            ' TypeCode is the only fixed-length field. The other one-character fields (BrandAlpha,
            ' VesselType, HullType, PropType and EngineType) stay variable-length with a maximum
            ' of 1.
            Me.Property(Function(t) t.TypeCode) _
                .IsFixedLength() _
                .HasMaxLength(1)
            ' Color1 and Color2 are each capped at 5 characters. Like every HasMaxLength here,
            ' this sets the column size EF expects, and a longer string fails EF validation on
            ' save.
            Me.Property(Function(t) t.Color1) _
                .HasMaxLength(5)
            Me.Property(Function(t) t.Color2) _
                .HasMaxLength(5)
            ' Make1, Make2 and Body allow 6 characters each, but Model allows only 5. So a
            ' 6-character value copied from one of them into Model fails validation.
            Me.Property(Function(t) t.Make1) _
                .HasMaxLength(6)
            Me.Property(Function(t) t.Make2) _
                .HasMaxLength(6)
            Me.Property(Function(t) t.Body) _
                .HasMaxLength(6)
            Me.Property(Function(t) t.Model) _
                .HasMaxLength(5)
            ' VIN allows 25 characters. VINInspect, mapped further down, gets no length setting in
            ' this map.
            Me.Property(Function(t) t.VIN) _
                .HasMaxLength(25)
            ' State and every other field ending in State are capped at 2 characters, which is
            ' room for a two-letter code such as TX. A spelled-out name fails validation.
            Me.Property(Function(t) t.State) _
                .HasMaxLength(2)
            Me.Property(Function(t) t.Country) _
                .HasMaxLength(8)
            ' Owner name and address lines take 40 characters, while the matching seller and
            ' return-to fields take 50. Copying a seller or return-to value into an owner field
            ' can therefore overflow it by up to 10 characters.
            Me.Property(Function(t) t.OwnerName) _
                .HasMaxLength(40)
            Me.Property(Function(t) t.OwnerName2) _
                .HasMaxLength(40)
            Me.Property(Function(t) t.OwnerAddress1) _
                .HasMaxLength(40)
            Me.Property(Function(t) t.OwnerAddress2) _
                .HasMaxLength(40)
            ' OwnerCity is capped at 20, not 40 like the owner address lines. A 21-character city
            ' fails here even though SellerCity and ReturnToCity accept up to 50.
            Me.Property(Function(t) t.OwnerCity) _
                .HasMaxLength(20)
            Me.Property(Function(t) t.OwnerState) _
                .HasMaxLength(2)
            ' Ten characters fit a ZIP+4 such as 12345-6789 (5 + 1 + 4). SellerZip and ReturnToZip
            ' use the same limit.
            Me.Property(Function(t) t.OwnerZip) _
                .HasMaxLength(10)
            ' Seller name, address lines and city all take 50 characters. SellerName2, near the
            ' end of this list, uses the same 50.
            Me.Property(Function(t) t.SellerName) _
                .HasMaxLength(50)
            Me.Property(Function(t) t.SellerAddress1) _
                .HasMaxLength(50)
            Me.Property(Function(t) t.SellerAddress2) _
                .HasMaxLength(50)
            Me.Property(Function(t) t.SellerCity) _
                .HasMaxLength(50)
            Me.Property(Function(t) t.SellerState) _
                .HasMaxLength(2)
            Me.Property(Function(t) t.SellerZip) _
                .HasMaxLength(10)
            ' PriorTitleNumber shares the 20-character limit of Number, DuplicateNumber and
            ' InLieuOfNumber, so a value from any one of them fits the others.
            Me.Property(Function(t) t.PriorTitleNumber) _
                .HasMaxLength(20)
            ' OdometerFlag holds at most 2 characters. OdometerRead, mapped below, gets no length
            ' setting here.
            Me.Property(Function(t) t.OdometerFlag) _
                .HasMaxLength(2)
            Me.Property(Function(t) t.SalesTaxNumber) _
                .HasMaxLength(10)
            ' Branded allows 30 characters and plays no part in the optional brand-code link
            ' configured at the end of the constructor.
            Me.Property(Function(t) t.Branded) _
                .HasMaxLength(30)
            ' Notes are limited per line. Three lines of 35 hold 105 characters in all, but no
            ' single field takes more than 35.
            Me.Property(Function(t) t.Notes1) _
                .HasMaxLength(35)
            Me.Property(Function(t) t.Notes2) _
                .HasMaxLength(35)
            Me.Property(Function(t) t.Notes3) _
                .HasMaxLength(35)
            ' CancelledDescription takes 50 characters. Cancelled and CancelledDateTime receive
            ' only column names below.
            Me.Property(Function(t) t.CancelledDescription) _
                .HasMaxLength(50)
            Me.Property(Function(t) t.RefundFlag) _
                .HasMaxLength(12)
            Me.Property(Function(t) t.DuplicateNumber) _
                .HasMaxLength(20)
            Me.Property(Function(t) t.InLieuOfNumber) _
                .HasMaxLength(20)
            ' Trust1 to Trust4 take 30 characters each. The four lines hold 120 characters
            ' together, but any single line still stops at 30.
            Me.Property(Function(t) t.Trust1) _
                .HasMaxLength(30)
            Me.Property(Function(t) t.Trust2) _
                .HasMaxLength(30)
            Me.Property(Function(t) t.Trust3) _
                .HasMaxLength(30)
            Me.Property(Function(t) t.Trust4) _
                .HasMaxLength(30)
            Me.Property(Function(t) t.BrandAlpha) _
                .HasMaxLength(1)
            ' Comments1 to Comments3 take 30 characters each, 90 in all. GUIComments, mapped
            ' below, has no length set in this map.
            Me.Property(Function(t) t.Comments1) _
                .HasMaxLength(30)
            Me.Property(Function(t) t.Comments2) _
                .HasMaxLength(30)
            Me.Property(Function(t) t.Comments3) _
                .HasMaxLength(30)
            ' The return-to block repeats the seller limits: 50 for the name, the three address
            ' lines and the city, 2 for the state and 10 for the ZIP.
            Me.Property(Function(t) t.ReturnToName) _
                .HasMaxLength(50)
            Me.Property(Function(t) t.ReturnToAddress1) _
                .HasMaxLength(50)
            Me.Property(Function(t) t.ReturnToAddress2) _
                .HasMaxLength(50)
            Me.Property(Function(t) t.ReturnToAddress3) _
                .HasMaxLength(50)
            Me.Property(Function(t) t.ReturnToCity) _
                .HasMaxLength(50)
            Me.Property(Function(t) t.ReturnToState) _
                .HasMaxLength(2)
            Me.Property(Function(t) t.ReturnToZip) _
                .HasMaxLength(10)
            ' ReturnToPhone and PhoneNumber both allow 22 characters, so a value from one always
            ' fits the other.
            Me.Property(Function(t) t.ReturnToPhone) _
                .HasMaxLength(22)
            ' VesselType, HullType, PropType and EngineType hold one character each. HasMaxLength
            ' sets only an upper bound, so an empty string still passes.
            Me.Property(Function(t) t.VesselType) _
                .HasMaxLength(1)
            Me.Property(Function(t) t.HullType) _
                .HasMaxLength(1)
            Me.Property(Function(t) t.PropType) _
                .HasMaxLength(1)
            Me.Property(Function(t) t.EngineType) _
                .HasMaxLength(1)
            Me.Property(Function(t) t.PhoneNumber) _
                .HasMaxLength(22)
            Me.Property(Function(t) t.SellerName2) _
                .HasMaxLength(50)
            ' InspectionType and SurrenderReason take 50 characters each. Neither is marked
            ' required, so Nothing is accepted for both.
            Me.Property(Function(t) t.InspectionType) _
                .HasMaxLength(50)
            Me.Property(Function(t) t.SurrenderReason) _
                .HasMaxLength(50)
            ' This length and the settings added with the column name further down configure the
            ' same property. Changing either place changes the same column.
            Me.Property(Function(t) t.JTWROSConjunction) _
                .HasMaxLength(7)

            ' Table & Column Mappings
            ToTable("Titles")
            ' Column names are spelled out even where they match the property, so renaming a
            ' property in TitleEntity does not rename its column. The key TitleId lives in column
            ' ID.
            Me.Property(Function(t) t.TitleId).HasColumnName("ID")
            ' Calling Property again for Number adds the column name to the length of 20 set
            ' above. Both settings land on one property, so the two passes can come in either
            ' order.
            Me.Property(Function(t) t.Number).HasColumnName("Number")
            Me.Property(Function(t) t.TypeCode).HasColumnName("TypeCode")
            ' IssueDate gets only a column name. This map sets no length, precision or required
            ' flag on it, so EF's conventions for its type apply.
            Me.Property(Function(t) t.IssueDate).HasColumnName("IssueDate")
            Me.Property(Function(t) t.Color1).HasColumnName("Color1")
            Me.Property(Function(t) t.Color2).HasColumnName("Color2")
            Me.Property(Function(t) t.Make1).HasColumnName("Make1")
            Me.Property(Function(t) t.Make2).HasColumnName("Make2")
            Me.Property(Function(t) t.Year).HasColumnName("Year")
            Me.Property(Function(t) t.Body).HasColumnName("Body")
            Me.Property(Function(t) t.Model).HasColumnName("Model")
            Me.Property(Function(t) t.VIN).HasColumnName("VIN")
            Me.Property(Function(t) t.IsNew).HasColumnName("IsNew")
            Me.Property(Function(t) t.FactoryPrice).HasColumnName("FactoryPrice")
            Me.Property(Function(t) t.PurchaseDate).HasColumnName("PurchaseDate")
            Me.Property(Function(t) t.State).HasColumnName("State")
            Me.Property(Function(t) t.Country).HasColumnName("Country")
            Me.Property(Function(t) t.OwnerName).HasColumnName("OwnerName")
            Me.Property(Function(t) t.OwnerName2).HasColumnName("OwnerName2")
            Me.Property(Function(t) t.OwnerAddress1).HasColumnName("OwnerAddress1")
            Me.Property(Function(t) t.OwnerAddress2).HasColumnName("OwnerAddress2")
            Me.Property(Function(t) t.OwnerCity).HasColumnName("OwnerCity")
            Me.Property(Function(t) t.OwnerState).HasColumnName("OwnerState")
            Me.Property(Function(t) t.OwnerZip).HasColumnName("OwnerZip")
            Me.Property(Function(t) t.SellerName).HasColumnName("SellerName")
            Me.Property(Function(t) t.SellerAddress1).HasColumnName("SellerAddress1")
            Me.Property(Function(t) t.SellerAddress2).HasColumnName("SellerAddress2")
            Me.Property(Function(t) t.SellerCity).HasColumnName("SellerCity")
            Me.Property(Function(t) t.SellerState).HasColumnName("SellerState")
            Me.Property(Function(t) t.SellerZip).HasColumnName("SellerZip")
            Me.Property(Function(t) t.PriorTitleNumber).HasColumnName("PriorTitleNumber")
            ' OdometerRead has no length above, while OdometerFlag beside it has one. The two are
            ' stored in separate columns, and nothing here links them.
            Me.Property(Function(t) t.OdometerRead).HasColumnName("OdometerRead")
            Me.Property(Function(t) t.OdometerFlag).HasColumnName("OdometerFlag")
            Me.Property(Function(t) t.DamageDisclose).HasColumnName("DamageDisclose")
            Me.Property(Function(t) t.SalesTaxNumber).HasColumnName("SalesTaxNumber")
            Me.Property(Function(t) t.Fee).HasColumnName("Fee")
            Me.Property(Function(t) t.Branded).HasColumnName("Branded")
            ' The column is VinInspect, cased unlike the property VINInspect. Keep the string as
            ' it is.
            Me.Property(Function(t) t.VINInspect).HasColumnName("VinInspect")
            Me.Property(Function(t) t.JTWROS).HasColumnName("JTWROS")
            ' JTWROSConjunction is the only property marked required here, so a title whose value
            ' is Nothing fails EF validation on save. IsUnicode(False) maps it to a non-Unicode
            ' column, and its length set above caps it at 7 characters.
            Me.Property(Function(t) t.JTWROSConjunction).HasColumnName("JTWROSConjunction").IsRequired().IsUnicode(False)
            Me.Property(Function(t) t.Notes1).HasColumnName("Notes1")
            Me.Property(Function(t) t.Notes2).HasColumnName("Notes2")
            Me.Property(Function(t) t.Notes3).HasColumnName("Notes3")
            ' Released and ReleasedDateTime are separate columns, and nothing in this map keeps
            ' the flag and its time in step. The same holds for Cancelled, Paid and Surrendered
            ' and their date fields.
            Me.Property(Function(t) t.Released).HasColumnName("Released")
            Me.Property(Function(t) t.ReleasedDateTime).HasColumnName("ReleasedDateTime")
            Me.Property(Function(t) t.Weight).HasColumnName("Weight")
            Me.Property(Function(t) t.Cancelled).HasColumnName("Cancelled")
            Me.Property(Function(t) t.CancelledDateTime).HasColumnName("CancelledDateTime")
            Me.Property(Function(t) t.CancelledDescription).HasColumnName("CancelledDescription")
            Me.Property(Function(t) t.EnteredDateTime).HasColumnName("EnteredDateTime")
            Me.Property(Function(t) t.Paid).HasColumnName("Paid")
            Me.Property(Function(t) t.PaidDateTime).HasColumnName("PaidDateTime")
            ' PaidBy, like IssuedBy further down, receives a column name but no length limit in
            ' this map.
            Me.Property(Function(t) t.PaidBy).HasColumnName("PaidBy")
            Me.Property(Function(t) t.RefundFlag).HasColumnName("RefundFlag")
            ' The column is ReceiptID, cased unlike the property ReceiptId. Keep the string as it
            ' is.
            Me.Property(Function(t) t.ReceiptId).HasColumnName("ReceiptID")
            Me.Property(Function(t) t.DuplicateNumber).HasColumnName("DuplicateNumber")
            Me.Property(Function(t) t.InLieuOfNumber).HasColumnName("InLieuOfNumber")
            Me.Property(Function(t) t.Trust1).HasColumnName("Trust1")
            Me.Property(Function(t) t.Trust2).HasColumnName("Trust2")
            Me.Property(Function(t) t.Trust3).HasColumnName("Trust3")
            Me.Property(Function(t) t.Trust4).HasColumnName("Trust4")
            Me.Property(Function(t) t.BrandAlpha).HasColumnName("BrandAlpha")
            Me.Property(Function(t) t.BrandCode).HasColumnName("BrandCode")
            Me.Property(Function(t) t.Comments1).HasColumnName("Comments1")
            Me.Property(Function(t) t.Comments2).HasColumnName("Comments2")
            Me.Property(Function(t) t.Comments3).HasColumnName("Comments3")
            ' GUIComments has no HasMaxLength above. If it is a string, EF places no length limit
            ' on it, unlike Comments1 to Comments3.
            Me.Property(Function(t) t.GUIComments).HasColumnName("GUIComments")
            ' DocumentId is stored in column DocID. Hand-written queries against Titles must use
            ' the column name, not the property name.
            Me.Property(Function(t) t.DocumentId).HasColumnName("DocID")
            Me.Property(Function(t) t.ReturnToName).HasColumnName("ReturnToName")
            Me.Property(Function(t) t.ReturnToAddress1).HasColumnName("ReturnToAddress1")
            Me.Property(Function(t) t.ReturnToAddress2).HasColumnName("ReturnToAddress2")
            Me.Property(Function(t) t.ReturnToAddress3).HasColumnName("ReturnToAddress3")
            Me.Property(Function(t) t.ReturnToCity).HasColumnName("ReturnToCity")
            Me.Property(Function(t) t.ReturnToState).HasColumnName("ReturnToState")
            Me.Property(Function(t) t.ReturnToZip).HasColumnName("ReturnToZip")
            Me.Property(Function(t) t.ReturnToPhone).HasColumnName("ReturnToPhone")
            ' ReturnedByMail and ReturnedInPerson are two independent columns, and this map does
            ' nothing to stop both from being set at once.
            Me.Property(Function(t) t.ReturnedByMail).HasColumnName("ReturnedByMail")
            Me.Property(Function(t) t.ReturnedInPerson).HasColumnName("ReturnedInPerson")
            Me.Property(Function(t) t.VesselType).HasColumnName("VesselType")
            Me.Property(Function(t) t.HullType).HasColumnName("HullType")
            Me.Property(Function(t) t.PropType).HasColumnName("PropType")
            Me.Property(Function(t) t.EngineType).HasColumnName("EngineType")
            Me.Property(Function(t) t.PhoneNumber).HasColumnName("PhoneNumber")
            Me.Property(Function(t) t.NoCharge).HasColumnName("NoCharge")
            Me.Property(Function(t) t.ReturnDate).HasColumnName("ReturnDate")
            Me.Property(Function(t) t.IssuedBy).HasColumnName("IssuedBy")
            ' This map declares no relationship on SellerCustomerId or ReturnToCustomerId. Unlike
            ' BrandCodeId below, they are mapped only as plain columns.
            Me.Property(Function(t) t.SellerCustomerId).HasColumnName("SellerCustomerId")
            Me.Property(Function(t) t.ReturnToCustomerId).HasColumnName("ReturnToCustomerId")
            Me.Property(Function(t) t.SellerName2).HasColumnName("SellerName2")
            Me.Property(Function(t) t.InspectionType).HasColumnName("InspectionType")
            Me.Property(Function(t) t.Surrendered).HasColumnName("Surrendered")
            Me.Property(Function(t) t.SurrenderDateTime).HasColumnName("SurrenderDateTime")
            Me.Property(Function(t) t.SurrenderReason).HasColumnName("SurrenderReason")
            ' LastModDateTime is mapped as a plain column. No concurrency token or
            ' database-generated setting is declared for it here.
            Me.Property(Function(t) t.LastModDateTime).HasColumnName("LastModDateTime")
            Me.Property(Function(t) t.VINValidationResponse).HasColumnName("VINValidationResponse")
            ' This column name and the foreign key declared just below refer to the same property,
            ' so the brand-code link reads and writes column BrandCodeId.
            Me.Property(Function(t) t.BrandCodeId).HasColumnName("BrandCodeId")
            ' A title may have no brand code. The link is optional, so BrandCodeId has to be a
            ' nullable type, and WithMany() with no argument gives TitleBrandEntity no collection
            ' of titles. BrandCode and BrandAlpha are ordinary columns that play no part in this
            ' link.
            HasOptional(Function(model) model.TitleBrandEntity) _
                .WithMany() _
                .HasForeignKey(Function(parent) parent.BrandCodeId)
        End Sub
    End Class
End Namespace
