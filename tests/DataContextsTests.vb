Imports System.Data.Entity
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The iDoc master, iDoc county, products and auditing contexts each build their model on their own
''' in-memory store, create its schema and keep a row written through one of their sets.
''' </summary>
Public Class DataContextsTests

    Private Shared Sub _Save(context As DbContext, entity As Object)
        context.Database.CreateIfNotExists()
        context.Set(entity.GetType()).Add(entity)
        context.SaveChanges()
    End Sub

    <Fact>
    Public Sub MasterContextKeepsACounty()
        Using context As New IDocMasterDBContext()
            _Save(context, New DocuProCommon.Entities.iDocMaster.CountyEntity With {
                .Name = "Laramie", .State = "WY", .Key = "LARAMIE", .GisUrl = "", .MonthlyHostingFee = 125.5D,
                .LicensedForDocumentAlerts = True, .Active = True, .LastDocAlert = #2024-03-01 08:30:00#})
        End Using
        Using context As New IDocMasterDBContext()
            Dim county = context.CountyEntities.Single(Function(c) c.Key = "LARAMIE")
            Assert.Equal("WY", county.State)
            Assert.Equal(125.5D, county.MonthlyHostingFee)
            Assert.Equal(#2024-03-01 08:30:00#, county.LastDocAlert.Value)
        End Using
    End Sub

    <Fact>
    Public Sub AuditingContextKeepsAnAuditRecord()
        Using context As New DocuproAuditingDataContext()
            _Save(context, New DocuProCommon.Entities.DocuproAuditing.AuditRecordEntity With {
                .TypeId = 2, .DatabaseName = "docupro", .TableName = "options", .PrimaryKey = "<OptionId=7>",
                .FieldName = "OptionValue", .OldValue = "N", .NewValue = "Y", .IdentifyingField = "office_state",
                .UserName = "clerk", .UpdateDate = #2024-03-01 08:30:00#})
        End Using
        Using context As New DocuproAuditingDataContext()
            Dim record = context.AuditRecordEntities.Single(Function(r) r.PrimaryKey = "<OptionId=7>")
            Assert.Equal(2, record.TypeId)
            Assert.Equal("Y", record.NewValue)
        End Using
    End Sub

    <Fact>
    Public Sub CountyContextKeepsADocumentWithItsParties()
        Using context As New iDocCountyDataContext("name=iDocCounty")
            Dim document As New DocuProCommon.Entities.iDocCounty.DocumentEntity With {
                .DocumentNumber = "2024-000123", .Department = "RECORDER", .Consideration = 1500D, .LastModifiedDate = #2024-03-01#}
            document.Parties.Add(New DocuProCommon.Entities.iDocCounty.PartyEntity With {.PartyName = "SMITH JOHN"})
            _Save(context, document)
        End Using
        Using context As New iDocCountyDataContext("name=iDocCounty")
            Dim document = context.DocumentEntities.Include("Parties").Single(Function(d) d.DocumentNumber = "2024-000123")
            Assert.Equal(1500D, document.Consideration)
            Assert.Equal("SMITH JOHN", document.Parties.Single().PartyName)
        End Using
    End Sub

    <Fact>
    Public Sub ProductsContextKeepsACustomerWithItsType()
        Using context As New ApexProductsDataContext()
            _Save(context, New DocuProCommon.Entities.ApexProducts.ApexCustomerEntity With {
                .CustomerName = "Laramie County", .CustomerKey = "LAR01", .Population = 100512,
                .CustomerType = New DocuProCommon.Entities.ApexProducts.ApexCustomerTypeEntity With {.CustomerTypeID = 3, .Description = "County"}})
        End Using
        Using context As New ApexProductsDataContext()
            Dim customer = context.ApexCustomerEntities.Include("CustomerType").Single(Function(c) c.CustomerKey = "LAR01")
            Assert.Equal(100512L, customer.Population)
            Assert.Equal("County", customer.CustomerType.Description)
        End Using
    End Sub

End Class
