Imports System.ComponentModel

Namespace DocuProCommon.Enums

    ''' <summary>
    ''' The rows of the MaritalStatus table: the value is MaritalStatusID and the Description its
    ''' Status (at most 20 characters). Birth and death records that predate the column get 0.
    ''' </summary>
    Public Enum MaritalStatus
        <Description("Unknown")>
        Unknown = 0
        <Description("Never Married")>
        NeverMarried = 1
        <Description("Married")>
        Married = 2
        <Description("Married, Separated")>
        MarriedSeparated = 3
        <Description("Widowed")>
        Widowed = 4
        <Description("Divorced")>
        Divorced = 5
    End Enum

End Namespace
