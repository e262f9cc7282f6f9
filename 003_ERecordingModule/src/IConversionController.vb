''' <summary>
''' Rehydrate takes the request package ByRef, so an implementation may replace the caller's
''' reference with another object.
''' </summary>
Public Interface IConversionController

    Sub Rehydrate(ByRef request As IRequestPackage)

End Interface
