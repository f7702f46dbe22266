' Stores vertical alignment alternatives in the road's VerticalAlternatives table, whose name is
' prefixed with Globalvalue or a given road name. UpdateAlternative replaces one alternative's
' rows with the saved rows of the Longtdu.AlternativeDes grid. When the RT2 parameter is 1, it
' first fills the TT values through Radiusto2T. AddAlternativeCLtoDB writes point arrays as the
' AutoDesign alternative in the same way. ClearLike2 tidies a grid's rows, and checking Acc writes
' the road's smooth flag.
Option Compare Text
Imports System.Math

Partial Friend Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes rows whose columns 1 and 2 are both empty, except the last row. Then, working
    ''' upward, it looks for places where column 5 changes between neighbours. If the two rows share
    ''' non-empty columns 1 and 2, one of the pair is dropped: the upper one when the lower row's
    ''' column 5 equals the value two rows up. Otherwise a blank row is inserted between them,
    ''' unless the upper row duplicates the row above it.
    ''' </summary>
    Function ClearLike2(ByRef OB8) As Object
        Dim n As Short
        Dim I, num3 As Object

        Dim r, c As Short
        r = OB8.row : c = OB8.Col : OB8.Redraw = False


        With OB8
            num3 = .rows - 2
            ' Going bottom-up keeps the indices of rows not yet visited valid after RemoveItem and
            ' AddItem.
            For n = num3 To 1 Step -1

                If .TextMatrix(n, 1) = "" And .TextMatrix(n, 2) = "" Then
                    .RemoveItem(n)
                Else
                    If .row > 0 Then .row = .row - 1
                End If
            Next n
            .row = 1

            I = .rows - 1
            For n = I To 2 Step -1
                If .TextMatrix(n, 5) <> .TextMatrix(n - 1, 5) And .TextMatrix(n, 5) <> "" And .TextMatrix(n - 1, 5) <> "" Then
                    If .TextMatrix(n, 1) = .TextMatrix(n - 1, 1) And .TextMatrix(n, 2) = .TextMatrix(n - 1, 2) And .TextMatrix(n, 1) <> "" Then
                        If .TextMatrix(n, 5) = .TextMatrix(n - 2, 5) Then
                            .RemoveItem(n - 1)
                        Else
                            .RemoveItem(n)
                        End If
                    Else

                        If Not (.TextMatrix(n - 1, 1) = .TextMatrix(n - 2, 1) And .TextMatrix(n - 1, 2) = .TextMatrix(n - 2, 2) And .TextMatrix(n - 1, 1) <> "") Then
                            .AddItem("", n)
                        End If
                    End If
                End If
            Next n
        End With


        OB8.Col = c
        OB8.Redraw = True


    End Function


    Sub UpdateAlternative(Optional ByRef alt As String = "")
        Dim DB2 As DAO.Recordset
        Dim DB1 As DAO.Recordset
        Dim s As String
        Dim r, i, j As Short
        Dim DBL2() As Single
        Dim efGetRoadParams As GeneralParameters.Parameters
        On Error GoTo s0111
        Call GlobalParams.generalParam.readparameters(efGetRoadParams)
        ' An explicit name wins; otherwise the entry selected in Sel3 is used.
        If alt <> "" Then s = alt Else s = Sel3.Items(Sel3.SelectedIndex)

        ' Quotes in the name are doubled so it stays a single SQL string literal.
        DB1 = db.OpenRecordset("select * from " & Globalvalue & "Verticalalternatives where namea ='" & Replace(s, "'", "''") & "'")
        ' An existing alternative keeps its indexalt, while a new one gets the highest stored
        ' indexalt plus one; for example, stored 1, 2 and 4 give 5. With an empty table r stays 0.
        If DB1.RecordCount > 0 Then
            r = DB1.Fields("indexalt").Value
        Else
            DB1.Close()
            DB1 = db.OpenRecordset("select distinct * from " & Globalvalue & "Verticalalternatives order by indexalt")
            If DB1.RecordCount > 0 Then
                DB1.MoveLast()
                i = DB1.Fields("indexalt").Value
                r = i + 1
            End If
        End If
        DB1.Close()
        DB1 = Nothing


        ' The old rows for this name are deleted before the grid is written back, so saving
        ' replaces the alternative instead of appending to it.
        db.Execute("delete * from " & Globalvalue & "Verticalalternatives where namea ='" & Replace(s, "'", "''") & "'")
        DB2 = db.OpenRecordset(Globalvalue & "VerticalAlternatives", DAO.RecordsetTypeEnum.dbOpenTable)

        If efGetRoadParams.RT2 = 1 Then
            ReDim DBL2(Longtdu.AlternativeDes.Rows - 1)
            Call Radiusto2T(DBL2)
        End If

        With Longtdu.AlternativeDes
            ' Only rows 1 to Rows-2 are saved; row 0 and the last grid row are not. INDEXPUT keeps
            ' the grid order.
            For i = 1 To .Rows - 2
                DB2.AddNew()
                DB2.Fields("nameA").Value = s
                DB2.Fields("indexalt").Value = r
                DB2.Fields("st").Value = .TextMatrix(i, 1)
                DB2.Fields("Elevation").Value = .TextMatrix(i, 2)
                If efGetRoadParams.RT2 = 1 Then
                    ' A zero is not written. Radiusto2T always leaves row 1 at zero.
                    If DBL2(i) <> 0 Then DB2.Fields("TT").Value = CStr(DBL2(i))
                Else
                    DB2.Fields("TT").Value = .TextMatrix(i, 4)
                End If
                DB2.Fields("INDEXPUT").Value = i
                DB2.Update(, False)
            Next i
        End With
        DB2.Close()
        DB2 = Nothing

        Exit Sub
s0111:
        ' Any error stops the save and shows its description.
        MsgBox(Err.Description)
        Err.Clear()
    End Sub
    Private Sub AddAlternativeCLtoDB(ByRef Station() As Single, ByRef Elevation() As Single, ByRef TT() As Single, ByRef num As Short, ByRef Road As String)
        Dim I, DB2, DB1 As Object
        Dim n, s As Short
        On Error GoTo s0111
        If num = 0 Then Exit Sub

        db.Execute("delete * from " & Road & "Verticalalternatives where namea ='AutoDesign'")
        DB2 = db.OpenRecordset(Road & "VerticalAlternatives", DAO.RecordsetTypeEnum.dbOpenTable)
        ' The new AutoDesign rows take one more than the highest indexalt left after the delete,
        ' or 1 when the table is empty. Points are read from index 1 to num.
        If DB2.RecordCount > 0 Then
            DB1 = db.OpenRecordset("select * from " & Road & "VerticalAlternatives order by indexalt")
            DB1.MoveLast()
            s = DB1.Fields("indexalt").Value
            DB1.Close()
            DB1 = Nothing
        End If
        For I = 1 To num

            DB2.AddNew()
            DB2.Fields("nameA").Value = "AutoDesign"
            DB2.Fields("indexalt").Value = s + 1
            DB2.Fields("INDEXPUT").Value = I
            DB2.Fields("st").Value = Station(I)
            DB2.Fields("Elevation").Value = Elevation(I)
            DB2.Fields("TT").Value = TT(I)
            DB2.update()
        Next I
        DB2.Close()
        DB2 = Nothing

        Exit Sub
s0111:
        Err.Clear()
    End Sub
    Private Sub Radiusto2T(ByRef t2() As Single)
        Dim a, b, st As Single
        Dim tt1, tt2 As Object
        On Error GoTo s0111

        Dim I, s, st1, st3, Element, meter As Single

        With Longtdu.AlternativeDes
            For I = 2 To .Rows - 2
                .row = I - 1 : .col = 2 : b = .Text : .col = 1 : a = .Text
                .row = I : .col = 2 : st1 = .Text : .col = 1 : s = .Text
                ' When two stations coincide, the grade is not recomputed and keeps its value from
                ' the previous vertex.
                If s - a <> 0 Then tt2 = (st1 - b) / (s - a)
                .row = I : .col = 2 : b = .Text : .col = 1 : a = .Text
                .row = I + 1 : .col = 2 : st1 = .Text : .col = 1 : s = .Text
                If s - a <> 0 Then tt1 = (st1 - b) / (s - a)
                .row = I : .col = 4
                If .Text <> "" Then st = .Text Else st = 0
                t2(I) = st * Abs(tt1 - tt2)

            Next I
        End With
        Exit Sub
s0111:
        ' Resume Next makes an error, such as a non-numeric cell, skip only the failing statement.
        Err.Clear()
        Resume Next

    End Sub
    Private Sub ACC_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Acc.CheckedChanged
        Dim s As Boolean
        If eventSender.Checked Then
            On Error Resume Next
            s = True
            Dim DB1 As DAO.Recordset
            ' The roadslist row for Globalvalue is edited in place, and errors in this branch are
            ' ignored by the Resume Next above.
            DB1 = db.OpenRecordset("select  * from roadslist WHERE road='" & Replace(Globalvalue, "'", "''") & "'")
            DB1.Edit()
            ' Inside this branch Checked is True, so smooth is always written as 0. Unchecking
            ' writes nothing here: checking BySec unchecks Acc and BySec_CheckedChanged writes 1.
            Select Case eventSender.Checked
                Case Not s
                    DB1.Fields("smooth").Value = 1
                Case s
                    DB1.Fields("smooth").Value = 0
            End Select
            DB1.Update(, False)
            DB1.Close()
            DB1 = Nothing
        End If
    End Sub


End Class
