' Stand-in for ArcObjects (ESRI.ArcGIS.GeoDatabaseUI) written for this project.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.GeoDatabaseUI

    Public Interface ICalculator
        Property Cursor As ICursor
        Property Field As String
        Property Expression As String
        Property PreExpression As String
        Function Calculate() As ICursor
    End Interface

    ''' <summary>
    ''' Field calculator: for every row of the cursor, evaluates Expression (VBScript-style: "text"
    ''' literals, numbers, [Field] references, + - * / ( ) and &amp;) and stores it in Field.
    ''' </summary>
    Public Class Calculator
        Implements ICalculator
        Public Property Cursor As ICursor Implements ICalculator.Cursor
        Public Property Field As String Implements ICalculator.Field
        Public Property Expression As String Implements ICalculator.Expression
        Public Property PreExpression As String Implements ICalculator.PreExpression

        Public Function Calculate() As ICursor Implements ICalculator.Calculate
            If Cursor Is Nothing Then Throw New InvalidOperationException("Calculator: no cursor set")
            ' Any PreExpression throws here, whereas the ArcObjects field calculator runs it as
            ' script code before it evaluates Expression for each row.
            If Not String.IsNullOrWhiteSpace(PreExpression) Then Throw New NotImplementedException("Calculator.PreExpression")
            Dim row As IRow = Cursor.NextRow()
            Dim target As Integer = -1
            While row IsNot Nothing
                If target < 0 Then
                    target = row.Fields.FindField(Field)
                    If target < 0 Then Throw New ArgumentException("Calculator: field not found: " & Field)
                End If
                row.Value(target) = Evaluate(Expression, row)
                row.Store()
                row = Cursor.NextRow()
            End While
            Return Cursor
        End Function

        Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

        ''' <summary>The value of a calculator expression for one row.</summary>
        Public Shared Function Evaluate(expr As String, row As IRow) As Object
            Dim e As String = expr.Trim()
            If e.Length >= 2 AndAlso e.StartsWith("""") AndAlso e.EndsWith("""") AndAlso e.IndexOf(""""c, 1) = e.Length - 1 Then Return e.Substring(1, e.Length - 2)
            Dim sb As New Text.StringBuilder()
            Dim i As Integer = 0
            While i < e.Length
                Dim c As Char = e(i)
                If c = "["c Then
                    Dim j As Integer = e.IndexOf("]"c, i)
                    If j < 0 Then Throw New ArgumentException("Calculator: bad expression " & expr)
                    Dim name As String = e.Substring(i + 1, j - i - 1)
                    Dim idx As Integer = row.Fields.FindField(name)
                    If idx < 0 Then Throw New ArgumentException("Calculator: field not found: " & name)
                    Dim v As Object = row.Value(idx)
                    If TypeOf v Is DBNull Then
                        sb.Append("NULL")
                    ElseIf TypeOf v Is String Then
                        sb.Append("'").Append(DirectCast(v, String).Replace("'", "''")).Append("'")
                    Else
                        sb.Append(Convert.ToString(v, Inv))
                    End If
                    i = j + 1
                ElseIf c = """"c Then
                    Dim j As Integer = e.IndexOf(""""c, i + 1)
                    If j < 0 Then Throw New ArgumentException("Calculator: bad expression " & expr)
                    sb.Append("'").Append(e.Substring(i + 1, j - i - 1).Replace("'", "''")).Append("'")
                    i = j + 1
                ElseIf c = "&"c Then
                    ' The & operator becomes + for DataTable.Compute, so two numeric operands are
                    ' added, whereas VBScript's & always joins its operands as text, so 1 & 2
                    ' gives "12" there.
                    sb.Append("+")
                    i += 1
                Else
                    sb.Append(c)
                    i += 1
                End If
            End While
            Using t As New DataTable()
                t.Locale = Inv
                Return t.Compute(sb.ToString(), "")
            End Using
        End Function
    End Class

End Namespace
