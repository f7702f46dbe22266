Option Strict Off
Option Explicit On

Imports System.Globalization

''' <summary>
''' Number texts for grids, reports and database keys. Every result uses the point as decimal
''' sign, whatever the system culture, since stations and levels are stored and compared as text.
''' </summary>
Module GlobalStringFunctions

    Private Function ToNumber(ByVal Value As Object) As Double
        If Value Is Nothing OrElse IsDBNull(Value) Then Return 0
        If TypeOf Value Is String Then Return Extensions.ToDouble(CStr(Value))
        Return CDbl(Value)
    End Function

    ''' <summary>
    ''' A number with two decimals ("12.50"), or with three when ThreeDecimals is set (levels that
    ''' callers turn into millimetres). Empty text stays empty.
    ''' </summary>
    Public Function makestring(ByVal Value As Object, Optional ByVal ThreeDecimals As Boolean = False) As String
        If TypeOf Value Is String AndAlso Trim(Value) = "" Then Return ""
        Return ToNumber(Value).ToString(If(ThreeDecimals, "0.000", "0.00"), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A coordinate or level with three decimals ("1234.500").</summary>
    Public Function makeC(ByVal Value As Object) As String
        Return ToNumber(Value).ToString("0.000", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A slope or angle with four decimals.</summary>
    Public Function makeC4(ByVal Value As Object) As String
        Return ToNumber(Value).ToString("0.0000", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The number as plain text with a decimal point ("12,5" and 12.5 both give "12.5"), the form
    ''' in which stations are stored in the road tables and used in their queries.
    ''' </summary>
    Public Function ConvertPoint(ByVal Value As Object) As String
        If TypeOf Value Is String AndAlso Trim(Value) = "" Then Return "0"
        If TypeOf Value Is Single Then Return CSng(Value).ToString(CultureInfo.InvariantCulture)
        Return ToNumber(Value).ToString("R", CultureInfo.InvariantCulture)
    End Function
End Module
