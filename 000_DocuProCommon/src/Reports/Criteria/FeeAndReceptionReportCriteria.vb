Imports System.Linq.Expressions
Imports DocuProCommon.Reports.Enums

Namespace DocuProCommon.Reports.Criteria

    ''' <summary>
    ''' Filters and order of the fee and reception report. The filter applies to rows of type T through
    ''' their ClassId and InstrumentGroupId properties.
    ''' </summary>
    Public Class FeeAndReceptionReportCriteria(Of T)

        Public Property RestrictByClasses As New List(Of Integer)

        Public Property RestrictByInstrumentGroups As New List(Of Integer)

        Public Property SortOrder As FeeAndReceptionReportSortOrder

        Public Function HasCriteria() As Boolean
            Return (RestrictByClasses IsNot Nothing AndAlso RestrictByClasses.Any) OrElse
                (RestrictByInstrumentGroups IsNot Nothing AndAlso RestrictByInstrumentGroups.Any)
        End Function

        ''' <summary>
        ''' The filter as an expression LINQ to Entities translates: a row passes when its ClassId is one
        ''' of RestrictByClasses and its InstrumentGroupId one of RestrictByInstrumentGroups (each only
        ''' when that list has items).
        ''' </summary>
        Public Function ToExpression() As Expression(Of Func(Of T, Boolean))
            Dim item = Expression.Parameter(GetType(T), "item")
            Dim body As Expression = Expression.Constant(True)
            If RestrictByClasses IsNot Nothing AndAlso RestrictByClasses.Any Then
                body = Expression.AndAlso(body, _IsIn(item, "ClassId", RestrictByClasses))
            End If
            If RestrictByInstrumentGroups IsNot Nothing AndAlso RestrictByInstrumentGroups.Any Then
                body = Expression.AndAlso(body, _IsIn(item, "InstrumentGroupId", RestrictByInstrumentGroups))
            End If
            Return Expression.Lambda(Of Func(Of T, Boolean))(body, item)
        End Function

        Private Shared Function _IsIn(item As ParameterExpression, propertyName As String, ids As List(Of Integer)) As Expression
            Dim value As Expression = Expression.Property(item, propertyName)
            Dim values As New List(Of Integer?)(ids.Select(Function(id) CType(id, Integer?)))
            If value.Type <> GetType(Integer?) Then
                value = Expression.Convert(value, GetType(Integer?))
            End If
            Return Expression.Call(Expression.Constant(values), GetType(List(Of Integer?)).GetMethod("Contains"), value)
        End Function

    End Class

End Namespace
