Namespace Migrations
Partial Public Class AddRecordSyncDocumentNumber

End Class
End Namespace
