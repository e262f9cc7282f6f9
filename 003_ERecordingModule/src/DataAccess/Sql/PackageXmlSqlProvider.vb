' Deletes every ePackageXML row that matches a package's ePackageId.
Imports ERecordingModule.Domain
Namespace DataAccess.Sql
    Friend Class PackageXmlSqlProvider
        Inherits ADataHelper
        Public Sub DeletePackagesXml(package As IRequestPackage)
            Dim params As New List(Of IDbDataParameter)
            params.Add(New Parameter("@PackageId", package.ePackageId))

            Delete("DELETE FROM ePackageXML WHERE ePackageId = @PackageId", params)
        End Sub

    End Class
End Namespace
