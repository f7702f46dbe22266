Option Strict Off
Option Explicit On

''' <summary>Rules of the point names that break lines and ranges are made of.</summary>
Module TopographyBreaklines

    ''' <summary>True when the name is a whole number (digits only), as a range "10-25" takes.</summary>
    Public Function a_clear_number(ByVal name As String) As Boolean
        name = Trim(name)
        Return name <> "" AndAlso name.All(Function(c) Char.IsDigit(c))
    End Function

End Module
