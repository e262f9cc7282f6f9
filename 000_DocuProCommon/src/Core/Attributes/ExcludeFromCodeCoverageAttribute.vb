Imports DocuProCommon.Enums

Namespace DocuProCommon.Core.Attributes

    ''' <summary>
    ''' Marks code that coverage tools leave out, with the reason. It has no effect at run time.
    ''' </summary>
    <AttributeUsage(AttributeTargets.All, Inherited:=False, AllowMultiple:=True)>
    Public NotInheritable Class ExcludeFromCodeCoverageAttribute
        Inherits Attribute

        Public Sub New()
        End Sub

        Public Sub New(reason As ExcludeFromCodeCoverageReasons)
            Me.Reason = reason
        End Sub

        Public Property Reason As ExcludeFromCodeCoverageReasons

    End Class

End Namespace
