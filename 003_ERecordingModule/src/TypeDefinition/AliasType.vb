Namespace TypeDefinition
    ''' <summary>
    ''' The code names no member of this type; None is the value a new object holds.
    ''' </summary>
    Public Enum AliasType
        None = 0
    End Enum
End Namespace
