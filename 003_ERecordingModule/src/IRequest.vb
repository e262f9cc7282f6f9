Public Interface IRequest
    'INFO: To be completed as the requirements are available.

    Property InternalAcctId As Integer
    ''' <summary>
    ''' Nullable here, but DateTimeOf on IResponse is a plain DateTime.
    ''' </summary>
    Property DateTimeOf As Nullable(Of DateTime)
    Property Packages As List(Of IPackage)


End Interface
