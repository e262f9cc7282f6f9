Imports DocuProCommon.Helpers
Imports DocuProCommon.Helpers.Validation
Imports DocuProCommon.POCO
Imports Microsoft.Practices.Prism
Imports DocuProCommon.Core
Imports DocuProCommon.Core.Exceptions
Imports DocuProCommon.Entities
Imports DocuProCommon.Enums
Imports DocuProCommon.Imaging
Imports DocuProCommon.POCO.Lookups

Partial Public Class DataIntegrationProcessor


#Region " Private Methods "

#Region " Class Initialization Methods "

#End Region
#End Region

End Class
