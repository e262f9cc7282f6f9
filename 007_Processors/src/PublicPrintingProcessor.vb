' Works out whether a user may use the department set up for public printing, and which department
' that is. DoesUserHaveAccessToPublicPrintingDepartment reads the department id from an options
' setting. It then asks the user data-access object about access and the department data-access
' object for the name. All three data-access objects are wrapped in Lazy and built on first use
' from the optional connection string. A call that finds no usable setting does not touch the user
' or department ones.
Imports DocuProCommon
Imports DocuProCommon.Core

Public Class PublicPrintingProcessor


#Region " PRIVATE MEMBERS "

    ''' <summary>
    ''' These fields are not ReadOnly because _InitializeDals, not a constructor, assigns them.
    ''' </summary>
    Private _optionsDal As Lazy(Of SoldaZa.DAL.OptionsDal)
    Private _userDal As Lazy(Of SoldaZa.DAL.UserDal)
    Private _departmentDal As Lazy(Of SoldaZa.DAL.DepartmentDal)
    Private ReadOnly _connectionString As String

#End Region

#Region " CONSTRUCTORS "
    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Public Sub New()
        _InitializeDals()
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Public Sub New(connectionString As String)
        _connectionString = connectionString
        _InitializeDals()
    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Private Sub _InitializeDals()

        _departmentDal = New Lazy(Of SoldaZa.DAL.DepartmentDal)(Function()
                                                                              Return _LoadDepartmentDal()
                                                                          End Function)

        _optionsDal = New Lazy(Of SoldaZa.DAL.OptionsDal)(Function()
                                                                        Return _LoadOptionsDal()
                                                                    End Function)

        _userDal = New Lazy(Of SoldaZa.DAL.UserDal)(Function()
                                                                  Return _LoadUserDal()
                                                              End Function)

    End Sub

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Private Function _LoadDepartmentDal() As SoldaZa.DAL.DepartmentDal
        ' Nothing or whitespace connection strings, including the parameterless-constructor case,
        ' use the data layer's own default. The options and user loaders follow the same rule.
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New SoldaZa.DAL.DepartmentDal()
        Else
            Return New SoldaZa.DAL.DepartmentDal(_connectionString)
        End If
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Private Function _LoadOptionsDal() As SoldaZa.DAL.OptionsDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New SoldaZa.DAL.OptionsDal()
        Else
            Return New SoldaZa.DAL.OptionsDal(_connectionString)
        End If
    End Function

    <Attributes.ExcludeFromCodeCoverage(Enums.ExcludeFromCodeCoverageReasons.JustConstructor)>
    Private Function _LoadUserDal() As SoldaZa.DAL.UserDal
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return New SoldaZa.DAL.UserDal()
        Else
            Return New SoldaZa.DAL.UserDal(_connectionString)
        End If
    End Function

#End Region

#Region " METHODS "

    Public Function DoesUserHaveAccessToPublicPrintingDepartment(userID As Long) As POCO.CanAccessPublicPrintingDepartmentResponse

        Dim responseModel As New POCO.CanAccessPublicPrintingDepartmentResponse()

        ' The department id is stored as option text, so it is checked before any numeric
        ' conversion.
        Dim optionValue As String = _optionsDal.Value.GetOptionValue(New Criteria.OptionCriteria() With {.OptionKey = "public_printing_department"})

        ' A missing, empty or non-numeric value skips all three assignments, and the response
        ' comes back with its default property values. IsNumeric also accepts decimals such as
        ' "12.5", which CLng and CInt round to the even integer 12.
        If IsNumeric(optionValue) Then
            ' The same option text is converted again at each use: CLng for the id and the access
            ' check, CInt for the name lookup.
            responseModel.PublicPrintingDepartmentId = CLng(optionValue)

            'does the user have access to the public printing department?
            responseModel.CanAccessPublicPrintingDepartment = _userDal.Value.CanUserAccessDepartment(userID, CLng(optionValue))

            'get the department name as well
            responseModel.PublicPrintingDepartmentName = _departmentDal.Value.GetDepartmentName(CInt(optionValue))

        End If

        ' The response is a new object on every path, whether or not the option held a usable
        ' number.
        Return responseModel

    End Function

#End Region

End Class
