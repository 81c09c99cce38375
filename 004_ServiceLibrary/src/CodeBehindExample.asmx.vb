' Publishes five arithmetic operations on two Double arguments as a web service whose SOAP
' attributes come from the implemented interface. Each operation computes its value and writes it
' to the console as an equation line, so nothing is returned to the caller.
Imports System.Web.Services

<WebService(Name:="MathService", Namespace:="http://example.org/math")> _
Public Class MathService
    Implements IMathService

    Public Sub Add(ByVal x As Double, ByVal y As Double) Implements IMathService.Add
        Console.WriteLine("{0} + {1} = {2}", x, y, x + y)
    End Sub

    Public Sub Subtract(ByVal x As Double, ByVal y As Double) Implements IMathService.Subtract
        Console.WriteLine("{0} - {1} = {2}", x, y, x - y)
    End Sub

    Public Sub Multiply(ByVal x As Double, ByVal y As Double) Implements IMathService.Multiply
        Console.WriteLine("{0} * {1} = {2}", x, y, x * y)
    End Sub

    Public Sub Divide(ByVal x As Double, ByVal y As Double) Implements IMathService.Divide
        ' Double division never throws, so y = 0 prints Infinity, -Infinity or NaN.
        Console.WriteLine("{0} / {1} = {2}", x, y, x / y)
    End Sub

    Public Sub [Mod](ByVal x As Double, ByVal y As Double) Implements IMathService.[Mod]
        ' The result takes the dividend's sign, so -7 Mod 3 prints -1, and y = 0 gives NaN.
        Console.WriteLine("{0} % {1} = {2}", x, y, x Mod y)
    End Sub
End Class
