Imports System.IO
Imports System.Runtime.Serialization
Imports ERecordingModule
Imports Xunit

Public Class ERecordingModuleTests

    ''' <summary>A package, the module's data contract, is serialized and read back with its values.</summary>
    <Fact>
    Public Sub PackageIsSerializedAndReadBack()
        ' The factory's four arguments come back, in order, as ePackageID, eVendorID, StatusID and
        ' PackageNumber; the other properties are set afterwards.
        Dim package = ePackage.CreateePackage(12, 3, 1, "PKG-2024-0012")
        package.SubmitterName = "Smith Title"
        package.DateTimeReceived = #2024-03-01 08:30:00#
        package.DocumentCount = 2
        Dim serializer As New DataContractSerializer(GetType(ePackage))
        Using stream As New MemoryStream()
            serializer.WriteObject(stream, package)
            ' The stream must be rewound to the start before reading, because WriteObject leaves
            ' the position at the end.
            stream.Position = 0
            Dim read = CType(serializer.ReadObject(stream), ePackage)
            ' DocumentCount and DateTimeReceived are nullable, so .Value both reads them and fails
            ' if the round trip lost them.
            Assert.Equal({12, 3, 1, 2}, {read.ePackageID, read.eVendorID, read.StatusID, read.DocumentCount.Value})
            Assert.Equal({"PKG-2024-0012", "Smith Title"}, {read.PackageNumber, read.SubmitterName})
            Assert.Equal(#2024-03-01 08:30:00#, read.DateTimeReceived.Value)
        End Using
    End Sub

End Class
