' Deletes road sections from the SectionsList grid and, for a single row, from the database. With
' the block box ticked, it confirms once and calls DellBlock for each row between r1 and r2,
' highest index first. Otherwise it confirms, deletes every table row whose trimmed st equals the
' current row's column 2 text, clears the form, then removes or blanks the grid row. Both paths
' end by calling SectionsList_ClickEvent. The grid's last row is never erased.
Option Compare Text
Option Strict Off
Option Explicit On
Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    Sub Erase1()
        ' A failing step resumes at the next statement, so one failed table delete does not stop
        ' the deletes after it.
        On Error GoTo er
        Dim ans
        Dim st As String
        Dim sqlSt As String
        Dim tmp As Object
        Dim i As Short

        SectionsList.Focus()

        Dim parameter As GeneralParameters.Parameters
        ' parameter.lang selects the language convertstring uses for the prompts.
        generalParam.readparameters(parameter)
        If block.CheckState <> 0 Then
            ans = MsgBox(convertstring("About to erase all selected sections", parameter.lang), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton1, convertstring("Warning", parameter.lang))
            If ans = MsgBoxResult.Cancel Then Exit Sub
            ' A one-row block calls DellBlock without moving the current row, and skips it if it
            ' is the last grid row.
            If r1 = r2 Then
                If r1 <> SectionsList.Rows - 1 Then
                    DellBlock()
                End If
                SectionsList_ClickEvent(SectionsList, New System.EventArgs())
            Else
                If r1 < r2 Then
                    ' Going from high to low means a removal never shifts the rows still to be
                    ' visited; for r1=2, r2=5 rows 5, 4, 3, 2 go in that order.
                    For i = r2 To r1 Step -1
                        If i <> SectionsList.Rows - 1 Then
                            SectionsList.row = i
                            DellBlock()
                        End If
                    Next i
                Else
                    If r1 > r2 Then
                        ' Same downward walk for a selection made bottom-up; here the current row
                        ' is set before the last-row check.
                        For i = r1 To r2 Step -1
                            SectionsList.row = i
                            If i <> SectionsList.Rows - 1 Then
                                DellBlock()
                            End If
                        Next i
                    End If
                End If
            End If
        Else
            If SectionsList.row <> SectionsList.Rows - 1 Then
                ans = MsgBox(convertstring("About to erase current selected sections", parameter.lang), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton1, convertstring("Warning", parameter.lang))
                If ans = MsgBoxResult.Cancel Then Exit Sub
                SectionsList.col = 2
                ' Column 2 holds the key that every delete below matches against trimmed st.
                st = SectionsList.Text
                ' Doubling single quotes keeps a key such as O'B inside the SQL string literal.
                sqlSt = Replace(Trim(st), "'", "''")
                ' Each table name is Globalvalue plus a suffix; only the first three use
                ' Globalvalue untrimmed.
                tmp = Globalvalue & "exist1"
                db.Execute("delete * from  " & tmp & " where  trim(st)='" & sqlSt & "'")

                tmp = Globalvalue & "structure1"
                db.Execute("delete * from  " & tmp & " where trim(st)='" & sqlSt & "'")

                tmp = Globalvalue & "basin1"
                db.Execute("delete * from  " & tmp & " where trim(st)='" & sqlSt & "'")
                tmp = Trim(Globalvalue) & "DITCHL1"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")
                tmp = Trim(Globalvalue) & "DITCHR1"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")
                ' Both ditch flags on RoadSectLayers are raised once the left and right ditch rows
                ' are gone.
                RoadSectLayers.ChangeRDitchInCross = True
                RoadSectLayers.ChangeLDitchInCross = True
                tmp = Trim(Globalvalue) & "Super"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")
                tmp = Trim(Globalvalue) & "attach"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")
                tmp = Trim(Globalvalue) & "Berma"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")
                tmp = Trim(Globalvalue) & "Utilities"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")
                tmp = Trim(Globalvalue) & "land"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")
                tmp = Trim(Globalvalue) & "Beside"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")
                tmp = Trim(Globalvalue) & "SideSlope"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")
                tmp = Trim(Globalvalue) & "TGeo"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")
                tmp = Trim(Globalvalue) & "Tstructure1"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")
                tmp = Trim(Globalvalue) & "Tbasin1"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")
                tmp = Trim(Globalvalue) & "sectLayers"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")

                tmp = Trim(Globalvalue) & "slopeLayer"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")
                tmp = Trim(Globalvalue) & "GuardRails"
                db.Execute("Delete * from " & tmp & " where trim(st)='" & sqlSt & "'")


                Clear1()

                ' A middle row is removed outright, while row 0 is blanked across columns 0 to 11
                ' and kept in the grid.
                If SectionsList.row <> SectionsList.Rows - 1 And SectionsList.row <> 0 Then
                    SectionsList.RemoveItem(SectionsList.row)
                Else
                    If SectionsList.row = 0 Then
                        For i = 0 To 11
                            SectionsList.col = i
                            SectionsList.Text = ""
                        Next i
                    End If
                End If
                ' Redraw is switched back on before the click handler runs for the row that is now
                ' current.
                SectionsList.Redraw = True
                SectionsList_ClickEvent(SectionsList, New System.EventArgs())
            End If
        End If
        Exit Sub
er:
        Resume Next
    End Sub

End Class
