Namespace Migrations
Partial Public Class SyncForeignKeysWithModel

End Class
End Namespace
