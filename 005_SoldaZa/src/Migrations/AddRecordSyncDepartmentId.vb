Namespace Migrations
Partial Public Class AddRecordSyncDepartmentId

End Class
End Namespace
