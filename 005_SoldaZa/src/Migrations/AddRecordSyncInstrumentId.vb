Namespace Migrations
Partial Public Class AddRecordSyncInstrumentId

End Class
End Namespace
