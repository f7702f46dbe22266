' Parses a fixed-column text file of surveying records into an array of RecSdr values, using one
' array slot per line read. A "00" header record sets the column layout, the coordinate order and
' the angle format for every line after it. Lines then fill slots as station ("02"), coordinate
' ("08") or observation ("09") records, and a "03" line supplies the target height for later
' observations. SumDef adds up character codes as a checksum, and StrDegrees rewrites a
' decimal-degree angle string as degree, minute and second digits. Option Strict Off allows the
' late-bound Object variables used by the parser.
Option Strict Off
Option Explicit On

Module NewPSet
    ''' <summary>
    ''' CoorRecieveSdr has parameters with the same names as this field and DataReceive, which hide
    ''' the module fields inside that function.
    ''' </summary>
    Public countPoint As Short
    Public EndOfRecieve As Boolean
    ''' <summary>
    ''' One parsed line; the slope distance and the two angles are kept as text.
    ''' </summary>
    Public Structure RecSdr
        Dim fStation As Boolean
        Dim pn As String 'Variable to store the point name
        Dim X As Double 'Variable to store the x coordinate
        Dim Y As Double 'Variable to store the y coordinate
        Dim h As Single 'Variable to store the Height/Elevation
        Dim pcode As String 'Variable to store the feature code
        Dim Vert As String
        Dim Horiz As String
        Dim SlopeDistance As String
        'Added extra
        Dim InstrumentHeight As Double
        Dim TargetHeight As Double
    End Structure
    Public DataReceive() As RecSdr
    Public CoordSend() As RecSdr
    '
    '
    Public Function CoorRecieveSdr(ByRef FileName As String, ByRef DataReceive() As NewPSet.RecSdr, ByRef countPoint As Single) As Boolean
        Dim ObjectLine As String
        Dim Tortal As Object
        Dim Hr As Object
        Dim filenumber As Object
        Dim i As Short
        Dim TypeData As String 'Variable to store the type of sdr record to read
        Dim TempString As String
        Dim INH As String
        Dim dhh As String
        Dim UNIT As String
        Dim FileOpened As Boolean
        '
        On Error GoTo Errdt
        DataReceive = Nothing
        If countPoint > 0 Then
            ' The number used here is the upper bound, so a countPoint of 50 gives slots 0 to 50.
            ReDim DataReceive(countPoint)
            countPoint = 0
        Else
            CoorRecieveSdr = False
            Exit Function
        End If
        filenumber = FreeFile()
        '
        FileOpen(filenumber, FileName, OpenMode.Input)
        ' The error handler checks this flag to tell a failed open apart from a failure while
        ' reading.
        FileOpened = True
        'Read data from file
        i = 1
        '
        'reads whole line of data
        '
        While Not EOF(filenumber)
            ObjectLine = LineInput(filenumber)
            If ObjectLine <> "" Then
                ' A leading line-feed character is removed so that the two-character record type
                ' starts at column 1.
                If Asc(ObjectLine) = 10 Then ObjectLine = Right(ObjectLine, Len(ObjectLine) - 1)
            End If
            ' Lines of four characters or fewer are not parsed, but i still advances for them.
            If Len(ObjectLine) > 4 Then 'retrive all data with the length of data more than four

                TypeData = Left(ObjectLine, 2)
                TempString = Left(ObjectLine, 4)
                Select Case TypeData
                    Case "00"
                        ' Header values stay in effect for all later lines. When dhh is "20", the
                        ' parser uses the narrow layout (4-character point names and 10-character
                        ' numbers); any other value, including empty before a header is read,
                        ' selects the wide 16-character layout.
                        dhh = Mid$(ObjectLine, 8, 2)
                        UNIT = Mid$(ObjectLine, 45, 1)
                        INH = Mid$(ObjectLine, 41, 1)
                    Case "02"
                        DataReceive(i).fStation = True
                        If dhh = "20" Then 'Run for SDR 33
                            DataReceive(i).pcode = Trim$(Mid$(ObjectLine, 49, 16))

                            DataReceive(i).pn = Trim$(Mid$(ObjectLine, 5, 4))
                            ''
                            If UNIT = "1" Then
                                ' When UNIT is "1", the first coordinate field goes to Y and the
                                ' second to X; any other value reverses them.
                                DataReceive(i).Y = CType(Trim$(Mid$(ObjectLine, 9, 10)), Double)
                                DataReceive(i).X = CType(Trim$(Mid$(ObjectLine, 19, 10)), Double)
                            Else
                                DataReceive(i).Y = CType(Trim$(Mid$(ObjectLine, 19, 10)), Double)
                                DataReceive(i).X = CType(Trim$(Mid$(ObjectLine, 9, 10)), Double)
                            End If
                            ' Blank or non-numeric text makes this conversion raise an error, and
                            ' Resume Next then skips only this assignment.
                            DataReceive(i).h = CType(Trim$(Mid$(ObjectLine, 29, 10)), Single)
                        Else
                            DataReceive(i).pcode = Trim$(Mid$(ObjectLine, 85, 16))
                            DataReceive(i).pn = Trim$(Mid$(ObjectLine, 5, 16))
                            DataReceive(i).InstrumentHeight = CType(Trim$(Mid$(ObjectLine, 69, 16)), Double)
                            If UNIT = "1" Then
                                DataReceive(i).Y = CType(Trim$(Mid$(ObjectLine, 21, 16)), Double)
                                DataReceive(i).X = CType(Trim$(Mid$(ObjectLine, 37, 16)), Double)
                            Else
                                DataReceive(i).Y = CType(Trim$(Mid$(ObjectLine, 37, 16)), Double)
                                DataReceive(i).X = CType(Trim$(Mid$(ObjectLine, 21, 16)), Double)
                            End If
                            DataReceive(i).h = CType(Trim$(Mid$(ObjectLine, 53, 16)), Single)
                        End If
                    Case "03"
                        If dhh = "20" Then
                            ' Hr keeps its value across lines and becomes the TargetHeight of
                            ' every later "09" record until the next "03" line; before any "03"
                            ' line it is Nothing, and CDbl gives 0.
                            Hr = Mid$(ObjectLine, 5, 10)
                        Else
                            Hr = Mid$(ObjectLine, 5, 16)
                        End If
                        Hr = GlobalStringFunctions.makestring(PortVal(Hr), False)
                        Tortal = 1

                    ' Narrow coordinate records take the feature code from column 39; wide ones
                    ' take it from column 69 and have no instrument height.
                    Case "08"
                        If dhh = "20" Then
                            DataReceive(i).pn = Trim$(Mid$(ObjectLine, 5, 4))
                            DataReceive(i).pcode = Trim$(Mid$(ObjectLine, 39, 14))

                            If UNIT = "1" Then
                                DataReceive(i).Y = CType(Trim$(Mid$(ObjectLine, 9, 10)), Double)
                                DataReceive(i).X = CType(Trim$(Mid$(ObjectLine, 19, 10)), Double)
                            Else
                                DataReceive(i).Y = CType(Trim$(Mid$(ObjectLine, 19, 10)), Double)
                                DataReceive(i).X = CType(Trim$(Mid$(ObjectLine, 9, 10)), Double)
                            End If

                            DataReceive(i).h = CType(Trim$(Mid$(ObjectLine, 29, 10)), Single)
                        Else
                            DataReceive(i).pcode = Trim$(Mid$(ObjectLine, 69, 16))
                            DataReceive(i).pn = Trim$(Mid$(ObjectLine, 5, 16))

                            If UNIT = "1" Then
                                DataReceive(i).Y = CType(Trim$(Mid$(ObjectLine, 21, 16)), Double)
                                DataReceive(i).X = CType(Trim$(Mid$(ObjectLine, 37, 16)), Double)
                            Else
                                DataReceive(i).Y = CType(Trim$(Mid$(ObjectLine, 37, 16)), Double)
                                DataReceive(i).X = CType(Trim$(Mid$(ObjectLine, 21, 16)), Double)
                            End If

                            DataReceive(i).h = CType(Trim$(Mid$(ObjectLine, 53, 16)), Single)
                        End If


                    Case "09"

                        If dhh = "20" Then
                            DataReceive(i).SlopeDistance = Trim$(Mid$(ObjectLine, 13, 10))
                            DataReceive(i).Vert = Trim$(Mid$(ObjectLine, 23, 10))
                            DataReceive(i).Horiz = Trim$(Mid$(ObjectLine, 33, 10))
                            DataReceive(i).pcode = Trim$(Mid$(ObjectLine, 43, 16))
                            DataReceive(i).pn = Trim$(Mid$(ObjectLine, 9, 4))
                        Else
                            DataReceive(i).SlopeDistance = Trim$(Mid$(ObjectLine, 37, 15))
                            DataReceive(i).Vert = Trim$(Mid$(ObjectLine, 53, 15))
                            DataReceive(i).Horiz = Trim$(Mid$(ObjectLine, 69, 15))
                            DataReceive(i).pcode = Trim$(Mid$(ObjectLine, 85, 16))
                            DataReceive(i).pn = Trim$(Mid$(ObjectLine, 21, 16))
                        End If
                        DataReceive(i).TargetHeight = CDbl(Hr)

                        ' When INH is "1", angles are converted by StrDegrees; otherwise the
                        ' decimal point is removed, so "123.4530" becomes "1234530" (InStr gives
                        ' 4, Left keeps "123", Right keeps the last 8 - 4 = 4 characters).
                        If INH = "1" Then
                            DataReceive(i).Vert = StrDegrees(DataReceive(i).Vert, False)
                            DataReceive(i).Horiz = StrDegrees(DataReceive(i).Horiz, False)
                        Else

                            Tortal = InStr(DataReceive(i).Vert, ".")
                            If Tortal > 0 Then
                                DataReceive(i).Vert = Left$(DataReceive(i).Vert, Tortal - 1) & Right$(DataReceive(i).Vert, Len(DataReceive(i).Vert) - Tortal)
                            End If

                            Tortal = InStr(DataReceive(i).Horiz, ".")
                            If Tortal > 0 Then
                                DataReceive(i).Horiz = Left$(DataReceive(i).Horiz, Tortal - 1) & Right$(DataReceive(i).Horiz, Len(DataReceive(i).Horiz) - Tortal)
                            End If
                        End If
                End Select
            End If

            ' Every line uses a slot, including headers, short lines and "03" lines, so slot
            ' numbers match line numbers and non-point slots keep their default values.
            i = i + 1
        End While
        FileClose(filenumber)
        CoorRecieveSdr = True

        Exit Function
' Error 9 happens when i passes the array bound: the array grows to i + 10 (bound 50 and i of 51
' give 61) and Resume retries the failed statement.
Errdt:
        Select Case Err.Number
            Case 9 ' Subscript out of range.
                ReDim Preserve DataReceive(i + 10)
                Resume
            Case Else
                ' An error before the file opened returns False; an error after that skips the
                ' failing statement, and the function still returns True at the end.
                If Not FileOpened Then
                    CoorRecieveSdr = False
                    Exit Function
                End If
                Resume Next
        End Select
    End Function
    '
    '
    '
    Public Function SumDef(ByRef RFS As String, ByRef sum As Integer) As Object

        Dim ones As String
        Dim Tot As Object
        For Tot = 1 To Len(RFS)
            ones = Mid$(RFS, Tot, 1)
            If ones = Chr(3) Then Exit For
            If ones = Chr(13) Then
            ElseIf ones = Chr(10) Then
                GoTo skip
            ElseIf ones = Chr(2) Then
                GoTo skip
            Else
                sum = sum + Asc(ones)
            End If
skip:
        Next
        ' The returned Object holds the same value now stored in sum.
        Return sum
    End Function
    '
    '
    '
    Private Function StrDegrees(ByRef angle As String, ByRef DecPoint As Boolean) As String
        Dim p As Short, Degrees As Short
        Dim TempString, DegString, AString As String
        Dim Minutes As Double, seconds As Double
        p = InStr(angle, ".")
        TempString = Format(PortVal(Left$(angle, p)), "000")
        Minutes = Math.Round(PortVal(Mid$(angle, p + 1, 4)) / 10000 * 3600)
        Degrees = Int(Minutes / 60)
        seconds = Minutes - Degrees * 60
        ' A fraction such as 9999 rounds to 3600 seconds, which is 60 minutes; the minutes then
        ' wrap to 0 and the whole-degree part goes up by one, so "10.9999" becomes "0110000".
        If Degrees = 60 Then
            Degrees = 0
            TempString = Format(PortVal(Left$(angle, p)) + 1, "000")
        End If

        AString = Format(Degrees, "00")
        DegString = Format(seconds, "00")

        ' angle is passed by reference, so the caller's string is overwritten as well as returned;
        ' DecPoint places a "." between the degrees and the minute and second digits.
        If DecPoint Then
            angle = TempString & "." & AString & DegString
        Else
            angle = TempString & AString & DegString
        End If
        Return angle
    End Function
End Module
