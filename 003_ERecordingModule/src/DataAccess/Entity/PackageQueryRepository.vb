Imports System.Linq.Expressions

Namespace DataAccess.Entity
Friend Class PackageQueryRepository
	Public Property Package() As ePackage
	Public Property Xml() As ePackageXML
	Public Property Status() As ePackageStatus
	Public Property Rejections() As IEnumerable(Of ePackageRejections)
	Public Property Vendor() As eVendors
End Class

Friend Class PackageQueryWithoutXml
	Inherits DynamicQuery.QueryComponent(Of PackageQueryRepository)

	'''	<summary>
	'''	retrieve package object without Xml
	'''	</summary>
	Public Overrides Function Query(dbContext As docupro_eRecordingEntities) As Linq.IQueryable(Of PackageQueryRepository)

		' Status and vendor are joined with Take(1), so a package lacking either is dropped.
		' Rejections are gathered into a collection per package, giving one row per package,
		' with an empty collection for a package with none. Xml is never filled here.
		Dim result = (From package In dbContext.ePackage
					  From PackageStatus In dbContext.ePackageStatus _
					  .Where(Function(data) data.ePackageStatusId = package.ePackageStatusId).Take(1)
					  From vendor In dbContext.eVendors _
					  .Where(Function(data) data.eVendorId = package.eVendorId).Take(1)
					  Select New PackageQueryRepository With {.Package = package, .Status = PackageStatus, .Vendor = vendor,
					  .Rejections = dbContext.ePackageRejections.Where(Function(data) data.ePackageId = package.ePackageId)})


		Return result

	End Function
End Class

Friend Class PackageVendorQuery
	Inherits DynamicQuery.QueryWrapper(Of PackageQueryRepository)

	Dim _vendorCode As String = String.empty

	Public Sub New(queryComponent As DynamicQuery.QueryComponent(Of PackageQueryRepository), vendorCode As String)
		MyBase.New(queryComponent)
		_vendorCode = vendorCode

	End Sub
	''' <summary>
	''' The vendor code filter is applied on top of the wrapped query and narrows whatever that
	''' query returns.
	''' </summary>
	Public Overrides Function Query(dbContext As docupro_eRecordingEntities) As Linq.IQueryable(Of PackageQueryRepository)
		Dim result = MyBase.Query(dbContext)
		result = result.Where(Function(data) data.Vendor.VendorCode = _vendorCode)


		Return result
	End Function

End Class

End Namespace
