Partial Module ROADS
    ''' <summary>
    ''' A station, coordinate or level as number text with three decimals ("12.500"), the accurate
    ''' form beside makestring's two decimals (the reports' ACCUR setting chooses between them).
    ''' </summary>
    Public Function makeNum(ByVal Value As Object) As String
        Return GlobalStringFunctions.makeC(Value)
    End Function
End Module
