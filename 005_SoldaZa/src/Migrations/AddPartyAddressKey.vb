Namespace Migrations
Partial Public Class AddPartyAddressKey

End Class
End Namespace
