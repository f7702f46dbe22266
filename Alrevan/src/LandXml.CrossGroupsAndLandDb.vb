' Reads cross-section and vertical-profile names out of LandXML DOM nodes into
' allxmlgr.ROADS(IND), writes point lists to a text file, and keeps each road's rows in the DAO
' database ROADS.db. findcrossgr relies on sortedformat to flag cross sections whose station
' values are out of order. UpdateLandDB keys a road as "r" plus its index, and CheckExistRoads
' reads those same roadslist rows back. Each routine traps errors, clears them and returns
' quietly, so a failure shows up only as unfilled arrays, a missing file or a default result.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Xml
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports System.IO.Compression

Partial Module LandXml
#Region "Global XML variables"

#End Region

#Region "LOAD AND SAVE DATA"



    '----------------------------FIND CROSS SECTIONS--------
    '------------------------------------------------------------------
    Public Sub findcrossgr(ByRef Node As MSXML2.IXMLDOMElement, ByRef IND As Short, ByRef sorted As Boolean)
        ' Any error jumps to err_, which clears it and leaves, so the ROADS arrays below may stay
        ' unassigned.
        On Error GoTo err_

        Dim k As Short, j As Short, prp As Short
        ' cod1 starts with bounds 0..1 and index 0 is never filled; names are stored from index 1
        ' on.
        Dim cod As Short = 1
        Dim cod1(cod) As String
        Dim fl1, dum As Boolean
        fl1 = False

        ' Walks grandchildren of Node, because CrossSectSurf elements sit one level below the
        ' children.
        For k = 1 To Node.childNodes.length
            For j = 1 To Node.childNodes(k - 1).childNodes.length

                If InStr(Node.childNodes(k - 1).childNodes(j - 1).baseName, "CrossSectSurf", CompareMethod.Binary) <> 0 Then
                    For prp = 1 To Node.childNodes(k - 1).childNodes(j - 1).attributes.length
                        dum = False
                        ' sortedformat is called for the element on every attribute pass. sorted
                        ' is only ever set to False here, so the caller must set it to True
                        ' beforehand.
                        If sortedformat(Node.childNodes(k - 1).childNodes(j - 1)) = False Then sorted = False : Exit For
                        If Node.childNodes(k - 1).childNodes(j - 1).attributes(prp - 1).baseName = "name" Then
                            Dim m As Object
                            ' Looks for a duplicate among the slots filled so far, so each
                            ' distinct name is kept once, in first-seen order.
                            For m = 1 To UBound(cod1)
                                If cod1(m) = Node.childNodes(k - 1).childNodes(j - 1).attributes(prp - 1).text Then
                                    dum = True : Exit For
                                End If
                            Next
                            If dum = False Then
                                ' Growing to cod + 1 before writing at cod keeps one empty slot
                                ' past the last name. For example, after names A and B, cod1 is
                                ' (empty, A, B, empty) and cod is 3.
                                ReDim Preserve cod1(cod + 1)
                                cod1(cod) = Node.childNodes(k - 1).childNodes(j - 1).attributes(prp - 1).text
                            End If
                            cod = UBound(cod1)
                            ' Only the first "name" attribute of each cross section is taken.
                            Exit For
                        End If

                    Next
                End If
            Next
        Next
        'redimensionar las dimensiones 
        allxmlgr.ROADS(IND).CrossExist = New String(UBound(cod1)) {}
        allxmlgr.ROADS(IND).CrossDes = New String(UBound(cod1)) {}
        allxmlgr.ROADS(IND).CrossStruct = New String(UBound(cod1)) {}
        allxmlgr.ROADS(IND).addex = New String(UBound(cod1)) {}
        allxmlgr.ROADS(IND).adddes = New String(UBound(cod1)) {}
        allxmlgr.ROADS(IND).addstr = New String(UBound(cod1)) {}
        ' All six lists start out holding the same collected names, with the same bounds.
        allxmlgr.ROADS(IND).CrossExist = Compatibility.VB6.CopyArray(cod1)
        allxmlgr.ROADS(IND).CrossDes = Compatibility.VB6.CopyArray(cod1)
        allxmlgr.ROADS(IND).CrossStruct = Compatibility.VB6.CopyArray(cod1)
        allxmlgr.ROADS(IND).addex = Compatibility.VB6.CopyArray(cod1)
        allxmlgr.ROADS(IND).adddes = Compatibility.VB6.CopyArray(cod1)
        allxmlgr.ROADS(IND).addstr = Compatibility.VB6.CopyArray(cod1)

        Exit Sub
err_:
        Err.Clear()
    End Sub
    '--------------SORTED FORMAT-------------------
    '-----------------------------------------------
    Public Function sortedformat(ByRef Node As MSXML2.IXMLDOMElement) As Boolean
        ' If there is no Pnt child, spl stays unset, UBound fails and the function ends at err_,
        ' returning the default False.
        On Error GoTo err_
        Dim spl, j, k
        For j = 0 To Node.childNodes.length - 1
            ' If several children contain "Pnt", the last one overwrites spl and is the one
            ' tested.
            If InStr(Node.childNodes(j).baseName, "Pnt", CompareMethod.Binary) <> 0 Then
                spl = Split(Node.childNodes(j).text, " ", -1, CompareMethod.Text)
            End If
        Next
        ' Checks the even-position tokens, the first value of each pair, for non-decreasing order.
        ' For "0 10 5 12 3 11" it compares 0 with 5, then 5 with 3, and returns False. Equal
        ' values pass.
        For j = 0 To UBound(spl) - 2 Step 2
            ' A token that CDbl cannot convert sends control to err_, so the result is then False.
            If CDbl(spl(j)) > CDbl(spl(j + 2)) Then Return False
        Next
        Return True
err_:
        Err.Clear()
    End Function
    Public Sub findvertgr(ByRef Node As MSXML2.IXMLDOMElement, ByRef IND As Short)
        On Error GoTo err_
        Dim cont, k As Object, j As Object
        ' Bounds are 0..length so that child k - 1 can go at index k; index 0 stays empty.
        ReDim allxmlgr.ROADS(IND).VertDes(Node.childNodes.length)
        ReDim allxmlgr.ROADS(IND).VertTopo(Node.childNodes.length)
        For k = 1 To Node.childNodes.length
            For j = 1 To Node.childNodes(k - 1).attributes.length
                If Node.childNodes(k - 1).attributes(j - 1).baseName = "name" Then
                    ' Both lists get the same name. A child with no "name" attribute leaves its
                    ' slot empty.
                    allxmlgr.ROADS(IND).VertTopo(k) = Node.childNodes(k - 1).attributes(j - 1).text
                    allxmlgr.ROADS(IND).VertDes(k) = Node.childNodes(k - 1).attributes(j - 1).text
                    Exit For
                End If
            Next
        Next

        Exit Sub
err_:
        Err.Clear()
    End Sub
    Public Sub addtotopo(ByRef nameIP() As String, ByRef ipX() As Double, ByRef ipY() As Double, ByRef File As String)
        On Error GoTo err_
        Exit Sub
err_:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' The arrays must hold at least num + 1 entries. Otherwise the first loop fails before the
    ''' file is opened, and nothing is written.
    ''' </summary>
    Public Sub filltopo1(ByRef namep() As String, ByRef X() As Double, ByRef Y() As Double, ByRef z() As Double, ByRef Code() As Single, ByRef ang() As Short, ByRef num As Integer, ByRef File As String)
        On Error GoTo err_
        Dim j As Object, ar(num) As String, k As Object
        For j = 0 To num
            '-----------------------------------Point Name X Y Z COD ANGLE
            If Code(j) <> -5000.555F And z(j) <> -5000 Then
                ' With code 3, angle 0 and point P1 at 100, 200, 50, this gives "P1  100  200  50
                ' 3   0".
                ar(j) = namep(j) & "  " & X(j) & "  " & Y(j) & "  " & z(j) & "  " & Code(j) & "   " & ang(j)
            ElseIf Code(j) = -5000.555F And z(j) <> -5000 Then
                ' A missing code is written as 0, so the line keeps all six fields.
                ar(j) = namep(j) & "  " & X(j) & "  " & Y(j) & "  " & z(j) & " 0 " & ang(j)
            Else
                ' Whenever z is missing, only name, X and Y are written, separated by single
                ' spaces, whatever the code.
                ar(j) = namep(j) & " " & X(j) & " " & Y(j)
            End If

        Next
        ' Closes file number 11 in case an earlier use left it open. Output mode replaces the file
        ' under the project path.
        FileClose(11)
        FileOpen(11, project & File, OpenMode.Output)
        For k = 0 To num
            PrintLine(11, ar(k))
        Next
        FileClose(11)
        Exit Sub
err_:
        Err.Clear()
    End Sub

#Region "Update lands database"

    Public Sub UpdateLandDB(ByRef rname As String, ByRef IND As Short)
        On Error GoTo err_
        Dim param As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(param)
        Dim rs1, rs2, rs3, rs5 As DAO.Recordset, cantidad As Object
        ' For IND 3, the key is "r3". This is the key that CheckExistRoads reads back from
        ' roadslist.
        Dim IND1 As String = "r" & IND, sql As String = "select * from roadslist where road= '" & IND1 & "' "
        Dim ROADName As Object = IND1
        rs5 = ROADS.db.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' RecordCount is used only as an existence test. A road that is already listed just gets
        ' its name (with quotes doubled) and index updated.
        If rs5.RecordCount > 0 Then
            sql = "update roadslist set roadname='" & Replace(rname, "'", "''") & "' , indexput=" & IND & " where road='" & ROADName & "' "
            ROADS.db.Execute(sql)
        Else
            If Trim(IND1) <> "" Then
                ' A new road gets one new row in each of CENTERLINES, LONGEXIST and LONGDES, with
                ' field 0 set to the road key.
                rs2 = ROADS.db.OpenRecordset("CENTERLINES", DAO.RecordsetTypeEnum.dbOpenDynaset)
                rs3 = ROADS.db.OpenRecordset("LONGEXIST", DAO.RecordsetTypeEnum.dbOpenDynaset)
                rs1 = ROADS.db.OpenRecordset("LONGDES", DAO.RecordsetTypeEnum.dbOpenDynaset)
                cantidad = rs2.RecordCount
                rs2.AddNew()
                rs3.AddNew()
                rs1.AddNew()
                rs5.AddNew()
                If Trim(rname) <> "" Then
                    ' Names longer than 20 characters are cut to their first 20 after trimming.
                    If Len(Trim(rname)) > 20 Then
                        rs5.Fields(1).Value = Left(Trim(rname), 20)
                    Else
                        rs5.Fields(1).Value = Trim(rname)
                    End If
                End If
                If IsDBNull(rs5.Fields(3).Value) OrElse rs5.Fields(3).Value = "" Then
                    ' A zero parameter stands for unset, so "20" and "-20" are used as defaults
                    ' for fields 3 and 4.
                    If param.r1 = 0 Then
                        rs5.Fields(3).Value = "20"
                    Else
                        rs5.Fields(3).Value = param.r1
                    End If

                    If param.l1 = 0 Then
                        rs5.Fields(4).Value = "-20"
                    Else
                        rs5.Fields(4).Value = param.l1
                    End If

                End If
                rs5.Fields(0).Value = IND1
                rs2.Fields(0).Value = IND1
                rs3.Fields(0).Value = IND1
                rs1.Fields(0).Value = IND1
                rs5.Fields("INDEXPUT").Value = IND
                rs5.Update()
                rs2.Update()
                rs3.Update()
                rs1.Update()
                rs2.Close()
                rs3.Close()
                rs1.Close()
                rs2 = Nothing
                rs3 = Nothing
                rs1 = Nothing
                ' Called only after all four new rows are saved, and only for a newly added road.
                CreateSectTables(IND1, ROADS.db)

            End If
        End If

        rs5.Close()
        rs5 = Nothing
        Exit Sub
err_:
        ' Closes whichever recordsets were opened before the failure. A half-added road may
        ' remain.
        If Not rs1 Is Nothing Then rs1.Close()
        If Not rs2 Is Nothing Then rs2.Close()
        If Not rs3 Is Nothing Then rs3.Close()
        If Not rs5 Is Nothing Then rs5.Close()
        Err.Clear()
    End Sub
    Public Function CheckExistRoads() As Short
        On Error GoTo err_
        Dim rs, rs2, rs3 As DAO.Recordset
        Dim Label As String
        rs2 = ROADS.db.OpenRecordset("select * from roadslist order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' MoveLast makes RecordCount reflect every row, not just those visited so far.
        If Not rs2.EOF Then rs2.MoveLast()
        ' An empty roadslist skips everything, and the function returns the default 0.
        If rs2.RecordCount > 0 Then
            If rs2.RecordCount = 1 Then
                Label = rs2.Fields("Road").Value
                rs = ROADS.db.OpenRecordset("select * from centerlines where road = '" & Label & "' order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
                ' The table name is built from the road key, so road "r3" reads table "r3names".
                rs3 = ROADS.db.OpenRecordset("select * from " & Label & "names order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
                ' A single road counts as existing only if it has centerline rows or rows in its
                ' names table.
                If rs.RecordCount = 0 And rs3.RecordCount = 0 Then
                    CheckExistRoads = 0
                Else
                    CheckExistRoads = 1
                End If
                rs.Close()
                rs3.Close()
            Else
                ' With two or more roads, the result is the number of roadslist rows, without
                ' checking their data.
                CheckExistRoads = rs2.RecordCount
            End If
        End If
        rs2.Close()
        Exit Function
err_:
        ' After an error, the function returns whatever value was set before it, or 0 if none was.
        If Not rs Is Nothing Then rs.Close()
        If Not rs2 Is Nothing Then rs2.Close()
        If Not rs3 Is Nothing Then rs3.Close()
        Err.Clear()
    End Function

#End Region

#End Region
End Module
