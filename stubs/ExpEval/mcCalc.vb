Imports System.Globalization

' Stand-in for the ExpEval formula evaluator (mcCalc), which no registry serves: evaluate, as the fee
' calculation calls it. The work is done by DataTable.Compute: numbers, + - * / %, parentheses, comparisons
' (1=1), True/False, And/Or/Not and IIF(condition, a, b). A condition evaluates to 1 (true) or 0 (false).
Namespace ExpEval

    ''' <summary>
    ''' Evaluates an arithmetic or conditional formula to a number.
    ''' </summary>
    Public Class mcCalc

        Private ReadOnly _table As New DataTable() With {.Locale = CultureInfo.InvariantCulture}

        ''' <summary>
        ''' The value of the formula; an expression it can't read throws.
        ''' </summary>
        Public Function evaluate(expression As String) As Decimal
            Dim result As Object = _table.Compute(expression, String.Empty)
            If result Is Nothing OrElse result Is DBNull.Value Then Return 0D
            If TypeOf result Is Boolean Then Return If(CBool(result), 1D, 0D)
            Return Convert.ToDecimal(result, CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
