Namespace Migrations
Partial Public Class ExportProfileSecurityUpdate

End Class
End Namespace
