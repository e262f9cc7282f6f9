Imports System.Linq.Expressions

Namespace DocuProCommon.Criteria

    ''' <summary>
    ''' Document search filters, turned into a filter on the search rows of type T: each filter applies
    ''' to the property of T with its name (DocumentId, DepartmentId, DocumentNumber, RecordedDate).
    ''' </summary>
    Public Class DocumentSearchCriteria(Of T)

        ''' <summary>
        ''' This list starts as Nothing, while DepartmentFilters starts empty. HasCriteria and
        ''' ToExpression treat a null id list and an empty one alike, as no filter.
        ''' </summary>
        Public Property DocumentIdsFilter As List(Of Integer)
        Public Property DepartmentFilters As New List(Of Integer)
        Public Property DocumentNumber As String
        Public Property RecordedDateBeginFilter As Date?
        Public Property RecordedDateEndFilter As Date?
        Public Property MaxRecords As Integer
        Public Property ShowNonValidatedDocuments As Boolean
        Public Property ShowRestrictedDocuments As Boolean
        Public Property ShowNonValidatedImages As Boolean
        Public Property ShowPrivateImages As Boolean
        Public Property DocumentId As Integer?
        Public Property InstrumentCode As String
        Public Property FileNumber As String
        Public Property AssessorNumber As String
        Public Property RecordedDateSearchOperator As DocuProCommon.Enums.SearchOperators
        Public Property DocumentIdSearchOperator As DocuProCommon.Enums.SearchOperators
        Public Property DocumentNumberSearchOperator As DocuProCommon.Enums.SearchOperators
        Public Property InstrumentCodeSearchOperator As DocuProCommon.Enums.SearchOperators
        Public Property FileNumberSearchOperator As DocuProCommon.Enums.SearchOperators
        Public Property AssessorNumberSearchOperator As DocuProCommon.Enums.SearchOperators
        Public Property FilterByCurrentUserDepartments As Boolean
        Public Property UserId As Integer

        ''' <summary>
        ''' Returns True when at least one id, department, text or date filter is set. Text that is
        ''' only whitespace counts as unset, and FilterByCurrentUserDepartments counts on its own
        ''' even when no departments are listed.
        ''' </summary>
        Public Function HasCriteria() As Boolean
            Return (DocumentIdsFilter IsNot Nothing AndAlso DocumentIdsFilter.Any()) OrElse (DepartmentFilters IsNot Nothing AndAlso DepartmentFilters.Any()) OrElse FilterByCurrentUserDepartments OrElse
                Not String.IsNullOrWhiteSpace(DocumentNumber) OrElse DocumentId.HasValue OrElse Not String.IsNullOrWhiteSpace(InstrumentCode) OrElse Not String.IsNullOrWhiteSpace(FileNumber) OrElse RecordedDateBeginFilter.HasValue OrElse RecordedDateEndFilter.HasValue
        End Function

        Public Function ToExpression() As Expression(Of Func(Of T, Boolean))
            Dim item = Expression.Parameter(GetType(T), "item")
            ' The body starts as the constant True, and each set filter is joined to it with
            ' AndAlso. With no filter set, the lambda matches every row; with several, all of them
            ' must hold.
            Dim body As Expression = Expression.Constant(True)
            If DocumentIdsFilter IsNot Nothing AndAlso DocumentIdsFilter.Any() Then body = _And(body, item, "DocumentId", Function(p) _InList(p, DocumentIdsFilter))
            ' A restriction to the user's departments keeps to DepartmentFilters even when it is empty.
            If DepartmentFilters IsNot Nothing AndAlso (DepartmentFilters.Any() OrElse FilterByCurrentUserDepartments) Then body = _And(body, item, "DepartmentId", Function(p) _InList(p, DepartmentFilters))
            If Not String.IsNullOrWhiteSpace(DocumentNumber) Then body = _And(body, item, "DocumentNumber", Function(p) Expression.Equal(p, Expression.Constant(DocumentNumber)))
            ' This test is applied on top of DocumentIdsFilter when both are set. The constant
            ' takes the property's type because Expression.Equal needs both sides to have one
            ' type; this lets it match an Integer or an Integer? property.
            If DocumentId.HasValue Then body = _And(body, item, "DocumentId", Function(p) Expression.Equal(p, Expression.Constant(DocumentId.Value, p.Type)))
            If Not String.IsNullOrWhiteSpace(InstrumentCode) Then body = _And(body, item, "InstrumentCode", Function(p) Expression.Equal(p, Expression.Constant(InstrumentCode)))
            If Not String.IsNullOrWhiteSpace(FileNumber) Then body = _And(body, item, "FileNumber", Function(p) Expression.Equal(p, Expression.Constant(FileNumber)))
            ' Both bounds are inclusive and compare the full value. For example, with the end
            ' filter at midnight of a day, a row recorded at 10:00 that same day is above the end
            ' bound and is left out.
            If RecordedDateBeginFilter.HasValue Then body = _And(body, item, "RecordedDate", Function(p) Expression.GreaterThanOrEqual(p, Expression.Constant(RecordedDateBeginFilter.Value, p.Type)))
            If RecordedDateEndFilter.HasValue Then body = _And(body, item, "RecordedDate", Function(p) Expression.LessThanOrEqual(p, Expression.Constant(RecordedDateEndFilter.Value, p.Type)))
            Return Expression.Lambda(Of Func(Of T, Boolean))(body, item)
        End Function

        Private Shared Function _And(body As Expression, item As ParameterExpression, propertyName As String, test As Func(Of Expression, Expression)) As Expression
            ' The property is looked up by its exact public name. A filter whose property T lacks
            ' is dropped without error, so for such a T that filter has no effect.
            If GetType(T).GetProperty(propertyName) Is Nothing Then Return body
            Return Expression.AndAlso(body, test(Expression.Property(item, propertyName)))
        End Function

        Private Shared Function _InList(p As Expression, ids As List(Of Integer)) As Expression
            ' ToList copies the ids when the expression is built, so later changes to the filter
            ' list do not reach it. For an Integer? property, the copy holds Integer? values so
            ' that List.Contains takes an argument of the property's type. When
            ' FilterByCurrentUserDepartments is set with no departments listed, the list is empty
            ' and Contains matches no row.
            If p.Type Is GetType(Integer) Then Return Expression.Call(Expression.Constant(ids.ToList()), "Contains", Nothing, p)
            Return Expression.Call(Expression.Constant(ids.Select(Function(id) CType(id, Integer?)).ToList()), "Contains", Nothing, p)
        End Function

    End Class

End Namespace
