' Saves the ditch settings entered on the RoadSection form for the station in station2. Left
' ditches go to the Globalvalue & "ditchl1" table and right ditches to the Globalvalue & "ditchr1"
' table. Each routine first reads any existing row for that station to keep its INVERT value. It
' then deletes the station's rows and appends one new row built from the form's controls, writing
' INVERT back only if a value was found. Both routines share one error handler shape: error 9 ends
' the routine, and every other error resumes at the next statement.
Partial Module ROADS
    Public Sub UpdateDitchl()
        On Error GoTo Err_Update
        Dim invL As String
        Dim dbchl1 As DAO.Recordset
        Dim Nomtab As String = Globalvalue & "ditchl1"
        If RoadSection.station2.Text <> "" Then
            If language = 2 Then
                dbchl1 = db.OpenRecordset("select * from  " & Nomtab & "  where cDBL(st)= ('" & Replace(CStr(PortVal(RoadSection.station2)), "'", "''") & "')")
            Else
                ' Val on both sides compares numerically, so a stored "10.0" matches a typed "10"
                ' because both give 10.
                dbchl1 = db.OpenRecordset("select * from  " & Nomtab & "  where val(st)= val('" & Replace(RoadSection.station2.Text, "'", "''") & "')")
            End If
        End If
        If Not IsDBNull((dbchl1.Fields("INVERT").Value)) Then invL = dbchl1.Fields("INVERT").Value
        If RoadSection.station2.Text <> "" Then
            If language = 2 Then
                ' A row is matched by the same cDBL(st) test as the lookup above in this branch
                ' and by val(st) in the other.
                db.Execute("delete * from  " & Nomtab & "  where cDBL(st)= ('" & Replace(CStr(PortVal(RoadSection.station2)), "'", "''") & "')")
            Else
                ' Deleting every matching row means a station that was saved twice under different
                ' spellings such as "10" and "10.0" ends up with only the new row.
                db.Execute("delete * from  " & Nomtab & "  where val(st)= val('" & Replace(RoadSection.station2.Text, "'", "''") & "')")
            End If
            dbchl1.Close()
            'Open the recordset
            dbchl1 = db.OpenRecordset(Nomtab, DAO.RecordsetTypeEnum.dbOpenDynaset)
            dbchl1.AddNew()
            ' The station is stored as trimmed text in the point form that ConvertPoint returns,
            ' not as the raw typed text.
            dbchl1.Fields("st").Value = Trim(ConvertPoint(RoadSection.station2.Text))
            dbchl1.Fields("SlopL").Value = CDbl(ConvertPoint(RoadSection.LL.Text))
            dbchl1.Fields("SlopR").Value = CDbl(ConvertPoint(RoadSection.LR.Text))
            dbchl1.Fields("Dist").Value = CDbl(ConvertPoint(RoadSection.DisL1.Text))
            dbchl1.Fields("dist1").Value = CDbl(ConvertPoint(RoadSection.DisL.Text))
            dbchl1.Fields("DistF").Value = CDbl(ConvertPoint(RoadSection.DisLF.Text))
            ' DepB is always written as the fixed text "-5000" and is not read from the form.
            dbchl1.Fields("DepB").Value = "-5000"
            dbchl1.Fields("Depedg").Value = CDbl(ConvertPoint(RoadSection.FrSecEdL.Text))
            ' Each option pair is stored as 1 when the named button is checked and 2 otherwise.
            If RoadSection.OptSideL.Checked = True Then
                dbchl1.Fields("DepFfrom").Value = 1
            Else
                dbchl1.Fields("DepFfrom").Value = 2
            End If
            If RoadSection.OptFrDesL.Checked = True Then
                dbchl1.Fields("start").Value = 1
            Else
                dbchl1.Fields("start").Value = 2
            End If
            If RoadSection.OptAtDesL.Checked = True Then
                dbchl1.Fields("End").Value = 1
            Else
                dbchl1.Fields("End").Value = 2
            End If
            dbchl1.Fields("SlLC").Value = CDbl(ConvertPoint(RoadSection.SlLC.Text))
            dbchl1.Fields("SlRC").Value = CDbl(ConvertPoint(RoadSection.SrLC.Text))
            dbchl1.Fields("DistlF").Value = CDbl(ConvertPoint(RoadSection.DLF.Text))
            dbchl1.Fields("SlLF").Value = CDbl(ConvertPoint(RoadSection.SlLF.Text))
            dbchl1.Fields("SlRF").Value = CDbl(ConvertPoint(RoadSection.SrLF.Text))
            ' dH and offs are written only when ChGrL is checked. Otherwise the new row keeps the
            ' table's defaults for those columns.
            If RoadSection.ChGrL.CheckState = CheckState.Checked Then
                dbchl1.Fields("CheckEx").Value = 1
                dbchl1.Fields("dH").Value = CDbl(ConvertPoint(RoadSection.DhL.Text))
                dbchl1.Fields("offs").Value = CDbl(ConvertPoint(RoadSection.OffsL.Text))
            Else
                dbchl1.Fields("CheckEx").Value = 0
            End If
            If RoadSection.ChbFl.CheckState = CheckState.Checked Then
                dbchl1.Fields("freeze").Value = 1
            Else
                dbchl1.Fields("freeze").Value = 0
            End If
            If invL <> "" Then dbchl1.Fields("INVERT").Value = invL
            ' Unlike the other numeric fields, bottom is given the raw WidL text with no
            ' ConvertPoint or CDbl step.
            dbchl1.Fields("bottom").Value = RoadSection.WidL.Text
            dbchl1.Fields("DepF").Value = CDbl(ConvertPoint(RoadSection.DepthLF.Text))
            dbchl1.Fields("DepC").Value = CDbl(ConvertPoint(RoadSection.DepthLC.Text))
            dbchl1.Fields("thick").Value = CDbl(ConvertPoint(RoadSection.ThickL.Text))
            dbchl1.Fields("theight").Value = CDbl(ConvertPoint(RoadSection.HL.Text))
            ' Nothing is stored until Update runs, so a failure after AddNew but before this line
            ' leaves the deleted station without a row.
            dbchl1.Update()
            dbchl1.Close()
        End If
        Exit Sub
Err_Update:
        ' An empty or non-numeric box makes CDbl fail with error 13. That falls to Case Else, so
        ' only that field is skipped and the remaining fields are still saved.
        Select Case Err.Number
            Case 438
                Resume Next
            Case 9
                Exit Sub
            Case Else
                Err.Clear()
                Resume Next
        End Select
    End Sub
    Public Sub UpdateDitchR()
        On Error GoTo Err_Update
        Dim invR As String
        Dim dbchR1 As DAO.Recordset
        Dim Nomtab As String = Globalvalue & "ditchr1"
        If RoadSection.station2.Text <> "" Then
            If language = 2 Then
                ' Unlike the left routine, this branch matches stored text exactly after trimming,
                ' so "10" does not match a stored "10.0".
                dbchR1 = db.OpenRecordset("select * from  " & Nomtab & "  where trim(st)= '" & Replace(Trim(ConvertPoint(RoadSection.station2.Text)), "'", "''") & "'")
            Else
                dbchR1 = db.OpenRecordset("select * from  " & Nomtab & "  where val(st)= val('" & Replace(RoadSection.station2.Text, "'", "''") & "')")
            End If
        End If
        If Not IsDBNull((dbchR1.Fields("INVERT").Value)) Then invR = dbchR1.Fields("INVERT").Value
        If RoadSection.station2.Text <> "" Then
            If language = 2 Then
                db.Execute("delete * from  " & Nomtab & "  where trim(st)= '" & Replace(Trim(ConvertPoint(RoadSection.station2.Text)), "'", "''") & "'")
            Else
                db.Execute("delete * from  " & Nomtab & "  where val(st)= val('" & Replace(RoadSection.station2.Text, "'", "''") & "')")
            End If
            dbchR1.Close()
            dbchR1 = db.OpenRecordset(Nomtab, DAO.RecordsetTypeEnum.dbOpenDynaset)
            dbchR1.AddNew()
            dbchR1.Fields("st").Value = ConvertPoint(Trim(RoadSection.station2.Text))
            dbchR1.Fields("SlopL").Value = CDbl(ConvertPoint(RoadSection.RL.Text))
            dbchR1.Fields("SlopR").Value = CDbl(ConvertPoint(RoadSection.RR.Text))
            dbchR1.Fields("Dist").Value = CDbl(ConvertPoint(RoadSection.DisR.Text))
            dbchR1.Fields("dist1").Value = CDbl(ConvertPoint(RoadSection.DisR1.Text))
            dbchR1.Fields("DistF").Value = CDbl(ConvertPoint(RoadSection.DisRF.Text))
            dbchR1.Fields("Depedg").Value = CDbl(ConvertPoint(RoadSection.FrSecEdR.Text))
            ' Here DepB is the fixed text " -5000", which has a leading space.
            dbchR1.Fields("DepB").Value = " -5000"
            If RoadSection.OptSideR.Checked = True Then
                dbchR1.Fields("DepFfrom").Value = 1
            Else
                dbchR1.Fields("DepFfrom").Value = 2
            End If
            If RoadSection.OptFrDesR.Checked = True Then
                dbchR1.Fields("start").Value = 1
            Else
                dbchR1.Fields("start").Value = 2
            End If
            If RoadSection.OptAtDesR.Checked = True Then
                dbchR1.Fields("End").Value = 1
            Else
                dbchR1.Fields("End").Value = 2
            End If
            ' The right table uses the same column names as the left one and is filled from the
            ' form's right-side controls.
            dbchR1.Fields("SlLC").Value = CDbl(ConvertPoint(RoadSection.SlRC.Text))
            dbchR1.Fields("SlRC").Value = CDbl(ConvertPoint(RoadSection.SrRC.Text))
            dbchR1.Fields("DistlF").Value = CDbl(ConvertPoint(RoadSection.DRF.Text))
            dbchR1.Fields("SlLF").Value = CDbl(ConvertPoint(RoadSection.SlRF.Text))
            dbchR1.Fields("SlRF").Value = CDbl(ConvertPoint(RoadSection.SrRF.Text))
            If RoadSection.ChGrR.CheckState = CheckState.Checked Then
                dbchR1.Fields("CheckEx").Value = 1
                dbchR1.Fields("dH").Value = CDbl(ConvertPoint(RoadSection.DhR.Text))
                dbchR1.Fields("offs").Value = CDbl(ConvertPoint(RoadSection.OffsR.Text))
            Else
                dbchR1.Fields("CheckEx").Value = 0
            End If
            If RoadSection.ChbFr.CheckState = CheckState.Checked Then
                dbchR1.Fields("freeze").Value = 1
            Else
                dbchR1.Fields("freeze").Value = 0
            End If
            ' bottom goes through CDbl here, so a non-numeric WidR skips the field instead of
            ' storing text.
            dbchR1.Fields("bottom").Value = CDbl(ConvertPoint(RoadSection.WidR.Text))
            If invR <> "" Then dbchR1.Fields("INVERT").Value = invR
            dbchR1.Fields("DepF").Value = CDbl(ConvertPoint(RoadSection.DepthRF.Text))
            dbchR1.Fields("DepC").Value = CDbl(ConvertPoint(RoadSection.DepthRC.Text))
            dbchR1.Fields("thick").Value = CDbl(ConvertPoint(RoadSection.ThickR.Text))
            dbchR1.Fields("theight").Value = CDbl(ConvertPoint(RoadSection.HR.Text))
            dbchR1.Update()
            dbchR1.Close()
        End If
        Exit Sub
Err_Update:
        ' Error 438 and the Case Else branch both continue at the next statement. Only error 9
        ' abandons the save.
        Select Case Err.Number
            Case 438
                Resume Next
            Case 9
                Exit Sub
            Case Else
                Err.Clear()
                Resume Next
        End Select
    End Sub

End Module
