''' <summary>
''' Converts a field-record text file into a fixed-column observation file, and supports the
''' measurement-parameters form. SDRtoIDAN reads its input twice. The first pass collects the '02'
''' records and the first two '09' records after each, and turns them into station names through
''' NamePoint. The second pass writes a header per station and one line per '09' record to the input
''' path with "m" appended, then sets bExist. updatelines uses createstring to place bracketed
''' markers at field positions read from GlobalParams.generalParam, while degreestrans and
''' Degrees_Grads reformat angle text.
''' </summary>
Module Mdistomat
    Private count As Short
    Private param As GeneralParameters.Parameters
    Private lastpriz As Single
    Private inerror As Boolean
    Private st As String
    Structure ElispePoints
        Dim Names() As String
        Dim A() As Single
        Dim B() As Single
        Dim Orient() As String
        Dim X() As Single
        Dim Y() As Single
        Dim XY() As Single
    End Structure
    ''' <summary>
    ''' Returns the index of the first entry among the first NamesCount items of nameslist that
    ''' equals Pname after trimming, or -1 when none does. If an error is raised, control falls
    ''' through ERR and the function returns the Short default of 0.
    ''' </summary>
    Public Function checkpointname(ByVal Pname As String) As Short
        On Error GoTo ERR

        Dim tinc As String
        Dim i As Short

        ' When NamesCount is 0 the loop body never runs and the result is -1.
        For i = 0 To NamesCount - 1
            tinc = Trim(nameslist(i))
            If tinc = Pname Then
                checkpointname = i
                Exit Function
            End If
        Next i
        checkpointname = -1
        Exit Function
ERR:
    End Function
    '-----------------------------
    '---EXPRESS grades as DEMS---
    '-----------------------------
    Public Function degreestrans(ByRef A As String) As String
        ' Splits packed angle text into "degrees,minutes,seconds". The last two characters are
        ' seconds, the two before them are minutes, and the rest is degrees. For example "1234530"
        ' gives "123,45,30". Text shorter than 5 characters is taken as whole degrees, so "90"
        ' gives "90,0,0", while "1230" is read as 1230 degrees and returns "EOF".
        Dim s As String, M As String, g As String
        Dim dgh As Object, dh As Object, th As Object

        If Len(A) < 5 Then
            g = A
            M = "0"
            s = "0"
            If PortVal(g) > 360 Or g = "" Then
                degreestrans = "EOF"
                Exit Function
            End If
        Else
            s = Right(A, 2)
            M = Mid(A, Len(A) - 3, 2)
            g = Left(A, Len(A) - 4)
        End If
        dgh = PortVal(s)
        dh = PortVal(M)
        th = PortVal(g)

        ' A value of 60 is carried into the next unit. The carried numbers are only used for the
        ' range check below, and the returned text is built from the original g, M and s.
        If dgh = 60 Then
            dh = dh + 1
            dgh = 0
        End If
        If dh = 60 Then
            th = th + 1
            dh = 0
        End If
        ' Out-of-range parts give "EOF", and 360 degrees passes only with zero minutes and
        ' seconds. For example "3600100" yields th = 360 and dh = 1, which is rejected.
        If dgh < 0 Or dgh > 60 Or dh < 0 Or dh > 60 Or th < 0 Or th > 360 Or (th = 360 And (dgh > 0 Or dh > 0)) Then
            degreestrans = "EOF"
            Exit Function
        End If
        degreestrans = g & "," & M & "," & s

    End Function
    '-------------------------------------------------------------
    '---Create String for printing from values of parameters-----
    '-------------------------------------------------------------
    Public Function createstring(ByVal h As String, ByRef s As Short, ByRef e As Short) As String
        ' Builds a marker "[" + filler + "]" that is l + 1 characters wide, where l = e - s. For s
        ' = 5 and e = 10, dots fill columns 2 to 6, the label covers columns 2 and 3, and "]"
        ' overwrites column 6, giving "[St..]". When l = 1 the result is "[]".
        Dim st As String
        Dim l As Short
        l = e - s
        st = Space(90)
        Mid$(st, 1, 1) = "["
        Mid$(st, 2, l) = New String(".", l)
        ' The label is written only when at least two inner columns exist. With l = 2 the closing
        ' bracket overwrites the label's second character, giving "[S]".
        If l > 1 Then Mid$(st, 2, 2) = h
        Mid$(st, l + 1, 1) = "]"
        createstring = Trim(st)
    End Function
    '-----------------------------------------------------------------
    '---view messages, wait for the answer to the next message--------
    '-----------------------------------------------------------------
    Public Function MyMsgBox(ByVal prompt As String, ByVal title As String) As Short
        ' Sets gMessageFormFlag to 1 while the dialog is up and back to 0 afterwards. The form is
        ' shown and hidden once before its label text is set and it is opened modally. The answer
        ' is read from gMessageFormReturnedValue after ShowDialog returns, so the form must store
        ' it before closing. Under Resume Next, a failing step is skipped.
        On Error Resume Next

        GlobalParams.gMessageFormFlag = 1

        MessageForm.Show()
        MessageForm.Hide()
        MessageForm.messagelbl.Text = prompt
        MessageForm.ShowDialog()

        MyMsgBox = CShort(GlobalParams.gMessageFormReturnedValue)

        GlobalParams.gMessageFormFlag = 0
    End Function
    '----------------------------------------
    '---CREATE MEASUREMENT PARAMETERS FORM---
    '----------------------------------------
    Public Sub updatelines()
        ' Fills the three labels of Distomat1 from the stored parameters. Line1 shows the axis
        ' order, Line2 shows the St and He markers, and Line3 shows No, H, V, Sd, Pr and
        ' optionally Cd. When dsts is 0, the labels are left as they are.
        On Error GoTo ERR
        Dim param As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(param)
        If param.dsts <> 0 Then
            If param.dxy = 0 Then
                Distomat1.Controls("Line1").Text = " X,Y"
            Else
                Distomat1.Controls("Line1").Text = " Y,X"
            End If
            Dim str As String, strt As String, s As Short, e As Short
            str = Space(90)
            s = param.dsts : e = param.dste
            strt = createstring("St", s, e)
            ' Each marker is written at column s + 1 of a 90-space line, so the row lines up with
            ' the field start positions. For example s = 5 places "[St..]" in columns 6 to 11. A
            ' later marker overwrites an earlier one where their ranges overlap.
            Mid$(str, s + 1, Len(strt)) = strt
            s = param.dhes : e = param.dhee
            strt = createstring("He", s, e)
            Mid$(str, s + 1, Len(strt)) = strt
            Distomat1.Controls("Line2").Text = str
            str = Space(90)
            s = param.dnos : e = param.dnoe
            strt = createstring("No", s, e)
            Mid$(str, s + 1, Len(strt)) = strt
            s = param.DHS : e = param.DHE
            strt = createstring("H", s, e)
            Mid$(str, s + 1, Len(strt)) = strt
            s = param.dvs : e = param.dve
            strt = createstring("V", s, e)
            Mid$(str, s + 1, Len(strt)) = strt
            s = param.ddis : e = param.ddie
            strt = createstring("Sd", s, e)
            Mid$(str, s + 1, Len(strt)) = strt
            s = param.dprs : e = param.dpre
            strt = createstring("Pr", s, e)
            Mid$(str, s + 1, Len(strt)) = strt
            s = param.DCs : e = param.dcen
            ' The Cd marker is drawn only when both its start and its end are nonzero.
            If s <> 0 And e <> 0 Then
                strt = createstring("Cd", s, e)
                Mid$(str, s + 1, Len(strt)) = strt
            End If
            Distomat1.Controls("Line3").Text = str
        End If
        Exit Sub
ERR:
        ' On any error, every open file is closed and the labels keep whatever was already
        ' assigned.
        FileClose()
    End Sub
    ' Translates degrees from the DEGREES value to GRAD and the opposite
    Public Function Degrees_Grads(ByVal Data As String, Optional ByVal ParamOption As Short = 0) '0: make C4 , 1 : NOT make C4
        ' Conversion runs only when the gunits setting is 0 or ParamOption is 1; otherwise Data is
        ' returned untouched. The degree sign (Chr(176)), the apostrophe and the double quote all
        ' become commas, so 12°30'15" becomes "12,30,15," before geom.Beta and geom.angle run.
        ' makeC4 is applied only when ParamOption is 0.
        Dim ParamGeneral As New GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(ParamGeneral)
        If ParamGeneral.gunits = 0 Or ParamOption = 1 Then
            Data = Replace(Data, Chr(176), ",")
            Data = Replace(Data, "'", ",")
            Data = Replace(Data, """", ",")
            Data = geom.Beta(1, Data)
            Data = geom.angle(0, CDbl(Data), ParamOption)
            If ParamOption = 0 Then
                Degrees_Grads = makeC4(Data)
            Else
                Degrees_Grads = Data
            End If
        Else
            Degrees_Grads = Data
        End If
    End Function
    Public gYesToAllFlag As Boolean
    Public gNoToAllFlag As Boolean
    ''' <summary>
    ''' If any index goes out of range, the handler grows the arrays by 100 and retries the same
    ''' statement. bExist ends True only when at least one '09' line was written.
    ''' </summary>
    Sub SDRtoIDAN(ByRef fileIdan As String)
        Dim n1 As Integer, num As Integer
        Dim Name As String, Height As String, Desc As String, SDname As String, NameOfAStation As String
        Dim PtIn As String(,)
        Dim S As String, RecCode As String, RecHead As String
        Dim SD As String, A As String, q As String, av As String, avu As String, St As String, ap As String
        Dim stit As String, contnew As String, m1 As String, m2 As String, contcouple As String
        Dim Dif As String, Eltov As String, WarnText As String, Stit1 As String, Stit2 As String
        Dim NumStop As Object, dts As Object, Flag52 As Object, LastNum As Object, LastNum1 As Object
        Dim wayst As String, NameSecPoint As String, Name0 As String, Name01 As String, Name2 As String
        Dim Hc As String, sd1 As String, strt As String, atkloop As String, Dc4 As String
        Dim out As Object, namest1 As Object
        Dim k As Object, mm As Object, Stepn As Object, StLine As Object
        Dim nnn As Object, HasDist As Object, PointCount As Object, prevPriz As Object
        Dim Pos1 As Object, Pos2 As Object, k1 As Object
        Dim Mn As String, ns As String, MinStr As String, SecStr As String, MinStr2 As String, SecStr2 As String
        Dim L1 As Single, C As Single, L2 As Single, C2 As Single
        Dim Zz As Short, Evd As Short, Zz2 As Short, Evd2 As Short
        Dim nameofstation As String() = New String(100) {}
        On Error GoTo ERR
        Dim line(100) As String
        Dim PtHeight(10) As Single
        Dim numSt(100) As Object
        Dim descSt(100) As String
        Dim nameStArr(100) As String
        Dim posStAll() As String
        ReDim PtIn(400, 2)
        ReDim posStAll(100)
        ' Because files 1 and 2 are closed first, FreeFile then returns 1 for num. The second pass
        ' depends on this, since it tests EOF(1).
        FileClose(1, 2)

        num = FreeFile()
        FileOpen(num, fileIdan, OpenMode.Input)
        n1 = FreeFile()
        FileClose(n1)
        ' Opening PROJECT.TIMM for output creates or empties it. The FileClose() that ends the
        ' first pass closes it.
        FileOpen(n1, AppPath & "\PROJECT.TIMM", OpenMode.Output)
        '----Calculate  Number of Stations--
        dts = 1
        ' dts is the next station slot, starting at 1, so after the scan it is one more than the
        ' number of '02' records. Flag52 selects which PtIn column, 1 or 2, the next '09' record
        ' fills, and each '02' resets it to 1.
        Flag52 = 1
        LastNum = 0
        LastNum1 = 0
        Do Until EOF(num)
            stit = LineInput(num)
            If stit <> "" Then
                ' Strips a leading line-feed character left at the start of the line.
                If Asc(stit) = 10 Then stit = Mid(stit, 2, Len(stit) - 1)
            End If
            Dif = Left(stit, 2)
            Eltov = Left(stit, 4)
            If Dif = "00" Then
                ' These characters of the latest '00' record select the layout. m2 = "20" means
                ' short fixed fields, contnew swaps the two height fields, and contcouple chooses
                ' the angle conversion. A later '00' record overrides an earlier one.
                m2 = Mid(stit, 8, 2)
                contnew = Mid(stit, 45, 1)
                contcouple = Mid(stit, 41, 1)
            End If
            If Dif = "13" Then
                WarnText = Left(stit, 31)
                ' Once this exact 31-character warning has been seen, LastNum = 1 makes the second
                ' pass skip '02SO' records without writing a header.
                If WarnText = "13ICWarning: Station not set up" Then LastNum = 1
            End If
            If Dif = "02" Then
                posStAll(dts) = stit
                dts = dts + 1
                Flag52 = 1
            End If
            If Dif = "09" Then
                ' Only the first two '09' records after each '02' are kept. If an '09' record
                ' appears before any '02' (dts = 1), Flag52 becomes 3, so '09' records are ignored
                ' until the next '02'.
                If Flag52 < 3 Then
                    NumStop = dts - 1
                    If dts = 1 Then
                        Flag52 = 3
                    Else
                        PtIn(NumStop, Flag52) = stit
                        Flag52 = Flag52 + 1
                    End If
                End If
            End If
        Loop
        ''------takes station names and ordersnums--------
        For k = 1 To dts
            ' The loop includes slot dts, which is still empty, so line(dts) becomes "". A station
            ' without two stored '09' records also gets an empty name.
            If posStAll(k) <> "" And PtIn(k, 1) <> "" And PtIn(k, 2) <> "" Then
                ' The Then branch is empty: layouts other than "20" fall through to the
                ' 16-character fields at 263. The "20" layout reads 4-character names and jumps to
                ' contin. In both cases only wayst is stored in line(k).
                If m2 <> "20" Then
                Else
                    wayst = Trim(Mid(posStAll(k), 5, 4))
                    NameSecPoint = " "
                    wayst = NamePoint(NameSecPoint, wayst)
                    Name0 = Mid(PtIn(k, 1), 9, 4)
                    Name01 = ""
                    Name0 = NamePoint(Name01, Name0)
                    Name2 = Mid(PtIn(k, 2), 9, 4)
                    Name01 = ""
                    Name2 = NamePoint(Name01, Name2)
                    GoTo contin
                End If
                NameSecPoint = Mid(posStAll(k), 85, 16)
                Stit1 = Trim(Mid(posStAll(k), 5, 16))
                If Len(Stit1) > 1 Then
                    Stit2 = Mid(Stit1, 1, 1)
                    wayst = RemNull(2, Stit2, Stit1)
                Else
                    wayst = Stit1
                End If
                NameSecPoint = " "
                wayst = NamePoint(NameSecPoint, wayst)
                Name0 = Mid(PtIn(k, 1), 21, 16)
                Stit1 = Trim(Name0)
                If Len(Stit1) > 1 Then
                    Stit2 = Mid(Stit1, 1, 1)
                    Stit1 = RemNull(2, Stit2, Stit1)
                End If
                Name01 = ""
                Name0 = NamePoint(Name01, Stit1)
                Name2 = Mid(PtIn(k, 2), 21, 16)
                Stit1 = Trim(Name2)
                If Len(Stit1) > 1 Then
                    Stit2 = Mid(Stit1, 1, 1)
                    Stit1 = RemNull(2, Stit2, Stit1)
                End If
                Name01 = ""
                Name2 = NamePoint(Name01, Stit1)
contin:
                line(k) = wayst
            Else : line(k) = ""
            End If
        Next
        ' Clears the slots from dts up to 100, so a lookup past the last station finds an empty
        ' name.
        For mm = dts To 100 Step 1 ' made to print all messages
            posStAll(mm) = "" : line(mm) = ""
        Next
        ' Builds descSt(mm) from four 10-character columns: the name, sd1, Hc and strt. The "20"
        ' layout reads 10-wide fields starting at columns 9, 19, 29 and 39, and the other layout
        ' reads 16-wide fields starting at columns 21, 37, 53 and 69.
        For mm = 1 To dts Step 1
            If posStAll(mm) <> "" Then ' Stations Names
                If m2 <> "20" Then
                Else
                    wayst = Trim(Mid(posStAll(mm), 5, 4))
                    NameSecPoint = Trim(Mid(posStAll(mm), 49, 16))
                    wayst = NamePoint(NameSecPoint, wayst)   'makes name of station
                    ' finds hight of Instrument
                    If contnew = "1" Then
                        Hc = Mid(posStAll(mm), 9, 10)
                        sd1 = Mid(posStAll(mm), 19, 10)
                    Else
                        Hc = Mid(posStAll(mm), 19, 10)
                        sd1 = Mid(posStAll(mm), 9, 10)
                    End If
                    strt = Mid(posStAll(mm), 29, 10)
                    atkloop = Mid(posStAll(mm), 39, 10)
                    GoTo contst
                End If
                NameSecPoint = Mid(posStAll(mm), 85, 16)
                Stit1 = Trim(Mid(posStAll(mm), 5, 16))  ' name of stations
                If Len(Stit1) > 1 Then
                    Stit2 = Mid(Stit1, 1, 1)
                    wayst = RemNull(2, Stit2, Stit1)
                Else
                    wayst = Stit1
                End If
                ' The name is brought to 10 characters: a shorter one goes through SpaceStr, and a
                ' longer one keeps its rightmost 10 characters.
                If Len(wayst) < 10 Then
                    wayst = SpaceStr(wayst, 10)
                Else
                    wayst = Right(wayst, 10)
                End If
                If contnew = "1" Then
                    Hc = Mid(posStAll(mm), 21, 16)  'height of instrument
                    sd1 = Mid(posStAll(mm), 37, 16)
                Else
                    Hc = Mid(posStAll(mm), 37, 16)
                    sd1 = Mid(posStAll(mm), 21, 16)
                End If
                strt = Mid(posStAll(mm), 53, 16)
                atkloop = Mid(posStAll(mm), 69, 16)
contst:
                out = PortVal(Hc)
                namest1 = PortVal(sd1)
                ' "######0.00" always gives two decimals and at least one integer digit, so 1.5
                ' becomes "1.50" before it is widened to 10 characters.
                Hc = Format(out, "######0.00")
                sd1 = Format(namest1, "######0.00")
                strt = Format(PortVal(strt), "######0.00")
                atkloop = Format(PortVal(atkloop), "######0.00")
                If Len(Hc) < 10 Then Hc = SpaceStr(Hc, 10)
                If Len(sd1) < 10 Then sd1 = SpaceStr(sd1, 10)
                If Len(strt) < 10 Then strt = SpaceStr(strt, 10)
                If Len(atkloop) < 10 Then atkloop = SpaceStr(atkloop, 10)
                descSt(mm) = wayst & sd1 & Hc & strt
            End If
        Next
        ' Closes every file, including the input, so the same input can be reopened under num for
        ' the second pass.
        FileClose()
        Flag52 = 0
        FileOpen(num, fileIdan, OpenMode.Input)
        PointCount = 0
        ' The output goes to file number 45 at the input path plus "m", so "JOB.SDR" is written to
        ' "JOB.SDRm".
        prevPriz = 0 : n1 = 45
        FileClose(n1)
        FileOpen(n1, fileIdan & "m", OpenMode.Output)
        nnn = 0
        Do While Not EOF(num)
            ' Reads the input in blocks of 100 lines. Once the end is reached partway through a
            ' block, the remaining slots are blanked so the dispatch loop skips them.
            For Stepn = 1 To 100
                If EOF(1) Then
                    For StLine = Stepn To 100
                        nameofstation(StLine) = ""
                    Next
                Else
                    nameofstation(Stepn) = LineInput(num)
                End If
            Next
            For Stepn = 1 To 100
                If nameofstation(Stepn) <> "" Then
                    If Asc(nameofstation(Stepn)) = 10 Then nameofstation(Stepn) = Mid(nameofstation(Stepn), 2, Len(nameofstation(Stepn)) - 1)
                    RecCode = Left(nameofstation(Stepn), 2)
                    Eltov = Left(nameofstation(Stepn), 4)
                    ' A '00' record only updates m1, which picks the layout for this pass. Codes
                    ' 02, 03 and 09 jump to their handlers, while '08' and all other codes are
                    ' ignored.
                    If RecCode <> "00" Then
                        If RecCode = "02" Then GoTo cont0
                        If RecCode = "03" Then GoTo cont1
                        If RecCode = "09" Then GoTo cont9
                        If RecCode = "08" Then GoTo q20
                        GoTo conti
                    End If
                    m1 = Mid(nameofstation(Stepn), 8, 2)
                    GoTo conti
cont0:
                    ' nnn is still advanced for a skipped '02SO' record, so it keeps matching the
                    ' first-pass station index, which counted every '02'.
                    If Eltov = "02SO" And LastNum = 1 Then nnn = nnn + 1 : GoTo conti
                    HasDist = 0
                    PrintLine(n1, " ")
                    nnn = nnn + 1
                    If m1 <> "20" Then
                        NameSecPoint = Trim(Mid(nameofstation(Stepn), 85, 16))
                        Stit1 = Trim(Mid(nameofstation(Stepn), 5, 16))
                        If Len(Stit1) > 1 Then
                            Stit2 = Mid(Stit1, 1, 1)
                            wayst = RemNull(2, Stit2, Stit1)
                        Else
                            wayst = Stit1
                        End If
                        wayst = NamePoint(NameSecPoint, wayst)
                        Height = Trim(Mid(nameofstation(Stepn), 69, 16)) 'Height of Prism
                    Else
                        NameSecPoint = Trim(Mid(nameofstation(Stepn), 49, 16))
                        Dc4 = Mid(nameofstation(Stepn), 5, 4)
                        wayst = Trim(Dc4)
                        wayst = NamePoint(NameSecPoint, wayst)
                        Height = Trim(Mid(nameofstation(Stepn), 39, 10))   'Height of Prism
                    End If
                    Height = Format(PortVal(Height), "######0.00")
                    If Len(Height) < 10 Then Height = SpaceStr(Height, 10)
                    If line(nnn) <> "" Then
                        Desc = Trim(line(nnn))
                        SDname = Trim(Height)
                        ' The header is 30 characters: the name right-aligned in 20 and the height
                        ' right-aligned in 10. The name from the first pass is used when one
                        ' exists. A name longer than 20 characters makes Space fail, and the
                        ' handler then ends the conversion with bExist False.
                        NameOfAStation = Space(20 - Len(Desc)) & Desc & Space(10 - Len(SDname)) & SDname
                    Else
                        Desc = Trim(wayst)
                        SDname = Trim(Height)
                        NameOfAStation = Space(20 - Len(Desc)) & Desc & Space(10 - Len(SDname)) & SDname
                    End If
                    PrintLine(n1, NameOfAStation)
                    GoTo conti
cont1:
                    If m1 = "20" Then
                        A = Mid(nameofstation(Stepn), 5, 10)
                    Else
                        A = Mid(nameofstation(Stepn), 5, 16)
                    End If
                    ' The value is kept with three decimals and reused by every later '09' line
                    ' until the next '03' record replaces it.
                    A = Format(PortVal(A), "#####0.000")
                    If Len(A) < 10 Then A = SpaceStr(A, 10)
                    HasDist = 1
                    GoTo conti
cont9:
                    RecHead = Left(nameofstation(Stepn), 4)
                    If m1 = "20" Then
                        avu = Mid(nameofstation(Stepn), 13, 10)
                        av = Mid(nameofstation(Stepn), 23, 10)
                        q = Mid(nameofstation(Stepn), 33, 10)
                        NameSecPoint = Trim(Mid(nameofstation(Stepn), 43, 16))
                        wayst = Trim(Mid(nameofstation(Stepn), 9, 4))
                        wayst = Space(10 - Len(wayst)) & wayst
                    Else
                        avu = Mid(nameofstation(Stepn), 37, 15)
                        av = Mid(nameofstation(Stepn), 53, 15)
                        q = Mid(nameofstation(Stepn), 69, 15)
                        NameSecPoint = Trim(Mid(nameofstation(Stepn), 85, 16))
                        wayst = Mid(nameofstation(Stepn), 21, 16)
                        Stit1 = Trim(wayst)
                        If Len(Stit1) > 1 Then
                            Stit2 = Mid(Stit1, 1, 1)
                            wayst = RemNull(2, Stit2, Stit1)
                        Else
                            wayst = Stit1
                        End If
                        If Len(wayst) > 10 Then wayst = Right(wayst, 10)
                        wayst = Space(10 - Len(wayst)) & wayst
                    End If
                    SD = Format(PortVal(avu), "#####0.000")
                    If Len(SD) < 10 Then SD = SpaceStr(SD, 10)
                    '---convert distance  and atken 
                    If contcouple = "1" Then
                        ' In this mode av and q carry fractional degrees after the point. For
                        ' example, av = "123.5000" gives Mn = "123" and L1 = 5000. That makes C =
                        ' 1800 seconds, so Zz = 30 and Evd = 0, giving "   1233000". Evd is a
                        ' Short, so the seconds are rounded when assigned.
                        Pos1 = InStr(av, ".")
                        Mn = Left(av, Pos1)
                        Mn = Format(PortVal(Mn), "000")
                        St = Mid(av, Pos1 + 1, 4)
                        L1 = PortVal(St)
                        C = L1 / 10000 * 3600
                        Zz = Int(C / 60)
                        Evd = C - Zz * 60
                        MinStr = Format(Zz, "00")
                        SecStr = Format(Evd, "00")
                        St = "   " & Mn & MinStr & SecStr
                        Pos2 = InStr(q, ".")
                        ns = Left(q, Pos2)
                        ns = Format(PortVal(ns), "000")
                        ap = Mid(q, Pos2 + 1, 4)
                        L2 = PortVal(ap)
                        C2 = L2 / 10000 * 3600
                        Zz2 = Int(C2 / 60)
                        Evd2 = C2 - Zz2 * 60
                        MinStr2 = Format(Zz2, "00")
                        SecStr2 = Format(Evd2, "00")
                        ap = "   " & ns & MinStr2 & SecStr2
                    Else
                        ' In this mode the point is removed and up to four digits after it are
                        ' kept, so "123.4530" becomes "1234530", the packed layout that
                        ' degreestrans splits. The result is then right-aligned in 10 characters.
                        k1 = InStr(av, ".")
                        If k1 > 0 Then
                            av = Left(av, k1 - 1) & Mid(av, k1 + 1, 4)
                        End If
                        St = Space(10 - Len(Trim(av))) & av
                        k1 = InStr(q, ".")
                        If k1 > 0 Then
                            q = Left(q, k1 - 1) & Mid(q, k1 + 1, 4)
                        End If
                        ap = Space(10 - Len(Trim(q))) & q
                    End If   '----end convert
                    ' The name is cut to 9 characters so the Space call for its 10-character
                    ' column never gets a negative count.
                    If Len(NameSecPoint) >= 10 Then NameSecPoint = Left(NameSecPoint, 9)
                    ' Each output line has six 10-character columns: the point name, ap, St, SD, A
                    ' and NameSecPoint. Before any '03' record has been read, A is empty.
                    Name = wayst & ap & St & SD & A & Space(10 - Len(NameSecPoint)) & NameSecPoint
                    PrintLine(n1, Name)
                    PointCount = PointCount + 1
                    GoTo conti
q20:
conti:
                    '---------------------CLOSE FOR
3333:
                End If
            Next
        Loop
        FileClose(num)
        FileClose(n1)
        '---------------------------------------------
        '-------NO POINTS IN DMS FILE , ERROR---------
        '---------------------------------------------
        If PointCount = 0 Then
            ' With no '09' lines written, the user gets a message between cursor changes, and
            ' bExist stays False.
            Cursor.Current = Cursors.Default
            bExist = False
            S = "The file  " + LCase(fileIdan) + "  is empty "
            RecMsg(S)
            Cursor.Current = Cursors.WaitCursor
            Exit Sub
        Else
            bExist = True
        End If
        Exit Sub
ERR:
        ' Error 9 is a subscript out of range. Each array grows by 100 and Resume repeats the
        ' failing statement. PtIn needs GrowRows because it is two-dimensional.
        If Err.Number = 9 Then
            ReDim Preserve numSt(UBound(numSt) + 100)
            ReDim Preserve posStAll(UBound(posStAll) + 100)
            ReDim Preserve line(UBound(line) + 100)
            ReDim Preserve descSt(UBound(descSt) + 100)
            ReDim Preserve nameStArr(UBound(nameStArr) + 100)
            PtIn = GrowRows(PtIn, 100)
            Resume
        End If
        ' Any other error closes all files and marks the result as missing.
        FileClose()
        bExist = False
        On Error Resume Next
    End Sub
    ''' <summary>
    ''' Returns a copy of arr with extra rows added and the same number of columns. ReDim Preserve
    ''' can only resize the last dimension, so rows have to be added by copying. For example, a
    ''' 401×3 PtIn becomes 501×3.
    ''' </summary>
    Private Function GrowRows(ByVal arr As String(,), ByVal extra As Integer) As String(,)
        Dim res(UBound(arr, 1) + extra, UBound(arr, 2)) As String
        For i As Integer = 0 To UBound(arr, 1)
            For j As Integer = 0 To UBound(arr, 2)
                res(i, j) = arr(i, j)
            Next
        Next
        Return res
    End Function
    Function NamePoint(ByRef Descript As String, ByRef pnt As String) As String
        If Descript <> "" Then
            ' l counts the description, a space and the name. "ST" with "100" gives l = 6, which
            ' is padded to "    ST 100".
            l = Len(Descript) + 1 + Len(pnt)
            If l > 10 Then
                ' When the total exceeds 10, the description is cut so the result is exactly 10
                ' characters. "ABCDEFGH" with "12" gives m = 7 and "ABCDEFG 12". Max keeps m at 0
                ' or above for names of 9 or more characters.
                Dim m As Object = Math.Max(0, 9 - Len(pnt))
                Descript = Left(Descript, m)
                NamePoint = Descript & " " & pnt
            Else
                NamePoint = Space(10 - l) & Descript & " " & pnt
            End If
            ' Because Descript is passed ByRef, the caller's description is emptied after use.
            Descript = ""
        Else
            ' When there is no description and the name is 10 or more characters, the name is
            ' returned as it is.
            If Len(pnt) < 10 Then NamePoint = Space(10 - Len(pnt)) & pnt Else NamePoint = pnt
        End If
    End Function
End Module
