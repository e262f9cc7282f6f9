Public Interface IPriaRequest
    'INFO: Keeping this simple until a need for expansion is warranted

    Property Type As String
    Property TypeOtherDescription As String 'SRS-109 - TFS# 2219 : Added for net pay functionality
    Property SequenceIdentifier As Integer

    ''' <summary>
    ''' Each request wraps one IPackage, the same type returned inside IPriaResponse.
    ''' </summary>
    Property Package As IPackage

End Interface
