Imports System.Data.Entity
Imports SoldaZa.Data
Imports Xunit

''' <summary>
''' The five contexts (recording, iDoc master, iDoc county, products, auditing) each build their model on the
''' in-memory store of their configured connection and create its schema, and a row written through one context
''' reads back through a new one.
''' </summary>
Public Class DataContextsTests

    ''' <summary>
    ''' Takes ownership of the context and disposes it when done. CreateIfNotExists builds the
    ''' schema before the first insert. The non-generic Set picks the entity set from the row's
    ''' runtime type, so one helper serves all five contexts.
    ''' </summary>
    Private Shared Sub _Save(context As DbContext, row As Object)
        Using context
            context.Database.CreateIfNotExists()
            context.Set(row.GetType()).Add(row)
            context.SaveChanges()
        End Using
    End Sub

    ''' <summary>
    ''' Each row is written and its context disposed before any read. The reads through new contexts
    ''' therefore show that the data reached the store, not just one context's local cache.
    ''' </summary>
    <Fact>
    Public Sub EachContextCreatesItsSchemaAndReadsBackARow()
        _Save(New DocuProDataContext(), New DocuProCommon.Entities.InstrumentEntity With {.Name = "WARRANTY DEED", .Code = "WD-CTX", .Active = True})
        _Save(New IDocMasterDBContext(), New DocuProCommon.Entities.iDocMaster.CountyEntity With {
            .Name = "Laramie", .State = "WY", .Key = "LARAMIE", .GisUrl = "", .MonthlyHostingFee = 125.5D, .LastDocAlert = #2024-03-01 08:30:00#})
        ' The county context takes "name=iDocCounty", a named connection from configuration, while
        ' the other four use their parameterless constructors.
        _Save(New iDocCountyDataContext("name=iDocCounty"), New DocuProCommon.Entities.iDocCounty.DocumentEntity With {
            .DocumentNumber = "2024-000123", .Department = "RECORDER", .Consideration = 1500D})
        _Save(New ApexProductsDataContext(), New DocuProCommon.Entities.ApexProducts.ApexCustomerEntity With {
            .CustomerName = "Laramie County", .CustomerKey = "LAR01",
            .CustomerType = New DocuProCommon.Entities.ApexProducts.ApexCustomerTypeEntity With {.CustomerTypeID = 3, .Description = "County"}})
        _Save(New DocuproAuditingDataContext(), New DocuProCommon.Entities.DocuproAuditing.AuditRecordEntity With {
            .TypeId = 2, .DatabaseName = "docupro", .TableName = "options", .PrimaryKey = "<OptionId=7>", .FieldName = "OptionValue", .NewValue = "Y",
            .UserName = "clerk", .UpdateDate = #2024-03-01 08:30:00#})

        Using context As New DocuProDataContext()
            Assert.Equal("WARRANTY DEED", context.InstrumentEntities.Single(Function(i) i.Code = "WD-CTX").Name)
        End Using
        Using context As New IDocMasterDBContext()
            Dim county = context.CountyEntities.Single(Function(c) c.Key = "LARAMIE")
            ' The decimal fee and the nullable date with its time must both come back unchanged.
            Assert.Equal(125.5D, county.MonthlyHostingFee)
            Assert.Equal(#2024-03-01 08:30:00#, county.LastDocAlert.Value)
        End Using
        Using context As New iDocCountyDataContext("name=iDocCounty")
            Assert.Equal(1500D, context.DocumentEntities.Single(Function(d) d.DocumentNumber = "2024-000123").Consideration)
        End Using
        Using context As New ApexProductsDataContext()
            Assert.Equal("County", context.ApexCustomerEntities.Include("CustomerType").Single(Function(c) c.CustomerKey = "LAR01").CustomerType.Description)
        End Using
        Using context As New DocuproAuditingDataContext()
            Assert.Equal("Y", context.AuditRecordEntities.Single(Function(r) r.PrimaryKey = "<OptionId=7>").NewValue)
        End Using
    End Sub

End Class
