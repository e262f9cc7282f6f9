Namespace Migrations
Partial Public Class AddReceiptItemCharges

End Class
End Namespace
