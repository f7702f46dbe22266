' Collects the "send to other sections" request for the road design control the user is working
' in, and opens the RoadSend dialog to carry it out. SendForAll first matches on the control's
' lowercased name and asks a Yes/No question, which sets ONE1 to 1 for the current cell only or 2
' for the whole set. It also fills shared module variables such as colL, Vall, Vall8, Coll8,
' VallBlock and roww with the column name and values to send. A second match on the name sets
' Tab1, the table name, by prefixing Globalvalue. These variables must be set before the dialog
' opens.
Imports Scripting
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports XtremeCommandBars
Imports System.Data.OleDb
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Geometry.Plane
Imports Autodesk.AutoCAD.DatabaseServices.OrderPlotType
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.PlottingServices
Imports Microsoft.VisualBasic.MsgBoxStyle
Imports Microsoft.VisualBasic.MsgBoxResult
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileIOException
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil
Imports Autodesk.Civil.Runtime


Partial Module ROADS

    Sub SendForAll(ByVal ob1 As Object)


        ' Any runtime error jumps to L1. The sub then ends without opening the dialog, and the
        ' exception message is shown to the user.
        On Error GoTo L1
        ' readparameters fills this structure; only its lang field is used here, to translate
        ' every prompt through convertstring.
        Dim Parameters As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(Parameters)


        Dim val2 As Short
        Dim res As Object
        Dim SendForm As RoadSend
        ' Named controls are matched by lowercased name; Case Else handles any control that has
        ' row and column properties and no name listed here.
        Select Case LCase(ob1.Name)
            Case "frbarrier"
                val2 = MsgBox(convertstring("Sending the Guard rails will overwrite old data if exists!", Parameters.lang), vbYesNo, AppVerName)
                If val2 = vbYes Then
                    ONE1 = 2
                Else
                    ONE1 = 1
                End If
            ' Left and right ditch controls map to the same column name in the inner Select; the
            ' side is decided later by Tab1, which is ditchl1 or ditchr1.
            Case "lr", "ll", "disl", "disl1", "disrf", "dislf", "widl", "rr", "rl", "disr", "disr1",
                    "widr", "depthrc", "depthlc", "depthrf", "depthlf", "depbetl", "depbetr", "frsecedl", "frsecedr",
                    "slrc", "sllc", "slrf", "sllf", "srlc", "srrc", "srrf", "srlf", "dlf", "drf", "dhl", "dhr",
                    "offsl", "offsr", "thickl", "thickr", "hl", "hr" 'ditches
                Dim h As String
                h = "  " & convertstring("Send the whole ditch to other sections.", Parameters.lang) & Chr(13) & Chr(13) & _
                "   " & convertstring("Yes - all ditch.", Parameters.lang) & Chr(13) & _
                "   " & convertstring("No  - current cell only.", Parameters.lang)
                val2 = MsgBox(h, vbYesNo, AppVerName)
                If val2 = vbYes Then
                    ONE1 = 2
                Else
                    ONE1 = 1
                End If

                ' Vall takes the control's displayed text as it stands, with no conversion to a
                ' number.
                Vall = ob1.Text
                Select Case LCase(ob1.Name)

                    Case "offsl", "offsr" : colL = "Offs"
                    Case "dhl", "dhr" : colL = "Dh"
                    Case "dlf", "drf" : colL = "DistlF"
                    Case "sllc", "slrc" : colL = "SlLC"
                    Case "sllf", "slrf" : colL = "SlLF"
                    Case "srlc", "srrc" : colL = "SlRC"
                    Case "srlf", "srrf" : colL = "SlRF"
                    Case "lr", "rr" : colL = "SlopR"
                    Case "ll", "rl" : colL = "SlopL"
                    Case "disl1", "disr" : colL = "Dist"
                    Case "disl", "disr1" : colL = "Dist1"
                    Case "dislf", "disrf" : colL = "distF"
                    Case "widl", "widr" : colL = "Bottom"
                    Case "depthrc", "depthlc" : colL = "DEPC"
                    Case "depthrf", "depthlf" : colL = "DEPF"
                    Case "depbetl", "depbetr" : colL = "DEPB"
                    Case "frsecedl", "frsecedr" : colL = "Depedg"
                    Case "optsidel", "optedgel", "optsider", "optedger" : colL = "DepFfrom"
                    Case "thickl", "thickr" : colL = "thick"
                    Case "hr", "hl" : colL = "theight"
                End Select
            Case "chgrl", "chgrr", "chbfl", "chbfr" 'ditches option
                Dim h As String
                h = "  " & convertstring("Send the whole ditch to other sections.", Parameters.lang) & Chr(13) & Chr(13) & _
                "   " & convertstring("Yes - all ditch.", Parameters.lang) & Chr(13) & _
                "   " & convertstring("No  - current cell only.", Parameters.lang)
                val2 = MsgBox(h, vbYesNo, AppVerName)
                If val2 = vbYes Then
                    ONE1 = 2
                Else
                    ONE1 = 1
                End If
                Select Case LCase(ob1.Name)

                    Case "chgrl", "chgrr"
                        colL = "CheckEx"
                        ' Only a value of exactly 1 gives "1"; any other checkbox state, checked
                        ' or not, sends "0".
                        If ob1.value = 1 Then Vall = "1" Else Vall = "0"
                    Case "chbfl", "chbfr"
                        colL = "Freeze"
                        If ob1.value = 1 Then Vall = "1" Else Vall = "0"
                End Select
            Case "optsidel", "optedgel", "optsider", "optedger", "optfrdesl", "optfrdesr", "optfrstl", "optfrstr", _
                    "optatstl", "optatstr", "optatdesl", "optatdesr" 'pavements options
                Dim h As String
                h = "  " & convertstring("Send the whole ditch to other sections.", Parameters.lang) & Chr(13) & Chr(13) & _
                "   " & convertstring("Yes - all ditch.", Parameters.lang) & Chr(13) & _
                "   " & convertstring("No  - current cell only.", Parameters.lang)
                val2 = MsgBox(h, vbYesNo, AppVerName)
                If val2 = vbYes Then
                    ONE1 = 2
                Else
                    ONE1 = 1
                End If
                ' Each pair of option buttons writes one column with a code: 1 for the design,
                ' side or "from design" choice and 2 for the other. If the button is not selected,
                ' Vall keeps whatever it held before.
                Select Case LCase(ob1.Name)
                    Case "optatdesl", "optatdesr"
                        colL = "End"
                        If ob1.value = True Then Vall = "1"
                    Case "optatstl", "optatstr"
                        colL = "End"
                        If ob1.value = True Then Vall = "2"
                    Case "optfrdesl", "optfrdesr"
                        colL = "Start"
                        If ob1.value = True Then Vall = "1"
                    Case "optfrstl", "optfrstr"
                        colL = "Start"
                        If ob1.value = True Then Vall = "2"
                    Case "optsidel", "optsider"
                        colL = "DepFfrom"
                        If ob1.value = True Then Vall = "1"
                    Case "optedgel", "optedger"
                        colL = "DepFfrom"
                        If ob1.value = True Then Vall = "2"
                End Select

            Case "berma1"
                Dim h As String
                h = "  " & convertstring("Send Berms to other sections.", Parameters.lang) & Chr(13) & Chr(13) & _
                "   " & convertstring("Yes - all design.", Parameters.lang) & Chr(13) & _
                "   " & convertstring("No  - current cell.", Parameters.lang)
                val2 = MsgBox(h, vbYesNo, AppVerName)
                If val2 = vbYes Then
                    ONE1 = 2
                Else
                    ONE1 = 1
                End If
                ' Berms, beside and edge-slope controls set no column value here; colL is assigned
                ' in the Tab1 Select below.
                res = 0
            Case "beside1"
                ' No prompt is shown for this control, so ONE1 keeps whatever value it held before
                ' the call.
                res = 0
            Case "edgeslopes"
                res = 0
            ' LCase of the literal gives "sideslope", the same value the lowercased name is
            ' compared against.
            Case LCase("SideSlope")
                val2 = MsgBox(convertstring("Send the whole SideSlopes by road height", Parameters.lang), vbYesNo, AppVerName)
                If val2 = vbYes Then
                    ONE1 = 2
                Else
                    ONE1 = 1
                End If
            Case LCase("util")
                Dim h As String
                h = "  " & convertstring("Send current cell to other section.", Parameters.lang) & Chr(13) & Chr(13) & _
                "   " & convertstring("Yes - current cell.", Parameters.lang) & Chr(13) & _
                "   " & convertstring("No  - entire row.", Parameters.lang)
                val2 = MsgBox(h, vbYesNo, AppVerName)

                ' This prompt is the reverse of the others: Yes means current cell only (ONE1 = 1)
                ' and No means the entire row (ONE1 = 2).
                If val2 = vbYes Then
                    ONE1 = 1
                Else
                    ONE1 = 2
                End If

                Select Case ob1.Col

                    Case 1 'idr

                    Case 2  'sheet

                    Case 4  'type

                    Case 5  ' cover

                End Select
            Case LCase("land")
                val2 = MsgBox(convertstring("Sending the whole Land Development overwriting old data if exists!", Parameters.lang), vbYesNo, AppVerName)
                If val2 = vbYes Then
                    ONE1 = 2
                Else
                    ONE1 = 1
                End If
            Case Else
                ' Rows 1 and 81 are not sent unless the cursor is in column 4; the sub returns
                ' without a dialog.
                If (ob1.row = 1 Or ob1.row = 81) And ob1.Col <> 4 Then Exit Sub


                Flj = 55
                Coll8 = ""
                ' Vall and roww record the clicked cell. The column branches below may overwrite
                ' Vall or add a paired value.
                Vall = ob1.Text
                roww = ob1.row
                Dim col As Short
                ' Reading another cell means moving ob1.Col, because Text always reads the current
                ' column. The original column is saved so it can be restored afterward.
                col = ob1.Col
                If ob1.cols > 5 Then
                    ob1.Col = 5
                    VallBlock = ob1.Text
                End If
                ob1.Col = col
                ' The selection is rebuilt from the restored column. For example, clicking row 7
                ' in column 2 with text "105.3", where column 1 holds "12.5", gives colL
                ' "elevation", Vall "105.3", Coll8 "offset", Vall8 "12.5" and roww 7.
                Select Case ob1.Col
                    ' In the first column the row is sent as an offset/elevation pair. Vall is
                    ' overwritten with column 1's text, not column 0's, and COLL9 is set to 1.
                    Case 0 'text first cell

                        COLL9 = 1

                        colL = "offset"
                        Coll8 = "elevation"
                        ob1.Col = 2
                        Vall8 = ob1.Text
                        ob1.Col = 1
                        Vall = ob1.Text

                        If ob1.cols > 5 Then
                            Coll5 = "Cover"
                            ob1.Col = 5
                            VallBlock = ob1.Text
                            ob1.Col = 4
                            ' Only the first character of the type cell is kept in Vall5. The grid
                            ' is left on column 4 here, and on column 1 when the grid has five or
                            ' fewer columns.
                            Vall5 = Left(ob1.Text, 1)
                        End If
                    ' Column 1 holds the offset and column 2 the elevation; each branch reads the
                    ' other cell into Vall8 and then moves back to the clicked column.
                    Case 1 'idr
                        colL = "offset"
                        Coll8 = "elevation"
                        ob1.Col = 2
                        Vall8 = ob1.Text

                        ob1.Col = 1
                    Case 2  'sheet
                        colL = "elevation"
                        Coll8 = "offset"
                        ob1.Col = 1
                        Vall8 = ob1.Text
                        ob1.Col = 2
                    ' The elevation column sets COLL9 to 3 and passes the row number and cell text
                    ' to ValElev. The table it gets depends on the control name.
                    Case 3
                        Dim cod As Short
                        cod = ob1.row
                        Dim elev1 As String
                        elev1 = ob1.Text
                        colL = "elevation"
                        COLL9 = 3

                        ' This comparison is case-sensitive, unlike the lowercased matches
                        ' elsewhere, so the names must match exactly.
                        If ob1.Name = "Basin" Then
                            ValElev("basin1", cod, elev1, 0)
                        ElseIf ob1.Name = "Structure_Renamed" Then
                            ValElev("structure1", cod, elev1, 0)
                        End If

                    ' The type column is sent with the value in column 5, read into VallBlock, and
                    ' the cursor is returned to column 4.
                    Case 4  'type
                        colL = "Cover"
                        ob1.Col = 5
                        VallBlock = ob1.Text
                        ob1.Col = 4

                    Case 9  ' layers
                        colL = "layers"
                        ob1.Col = 9
                        valsublayer = ob1.Text

                End Select

        End Select

        ' A second pass on the name chooses the target table. Every table name starts with
        ' Globalvalue, and some branches convert it to upper case.
        Select Case LCase(ob1.Name)
            Case "exist"
                Tab1 = Globalvalue & "exist1"
            Case "basin"
                Tab1 = Globalvalue & "basin1"
            Case Is = "structure_renamed"
                Tab1 = Globalvalue & "structure1"
            ' Right-side ditch, pavement option and checkbox controls all share the ditchr1 table;
            ' the left-side list below uses ditchl1.
            Case "rr", "rl", "disr", "disr1", "widr", "disrf", "depthrc", "depthrf", "depbetr", "frsecedr", "optsider", "optedger", "chbfr", "chgrr", "optfrdesr", "optfrstr", "optatstr", "optatdesr", "drf", "slrc", "srrc", "slrf", "srrf", "dhr", "offsr", "thickr", "hr"
                Tab1 = Globalvalue & "ditchr1"
            Case "lr", "ll", "disl", "disl1", "widl", "dislf", "depthlf", "depthlc", "depbetl", "frsecedl", "optsidel", "optedgel", "chbfl", "chgrl", "optfrdesl", "optfrstl", "optatstl", "optatdesl", "dlf", "sllc", "srlc", "sllf", "srlf", "dhl", "offsl", "thickl", "hl"
                Tab1 = Globalvalue & "ditchl1"
            Case "berma1"
                Tab1 = Globalvalue & "berma"
                colL = "berma"
            Case "sideslope"
                Tab1 = UCase(Globalvalue & "SIDESLOPE")
                colL = "SideSlope"
            Case "edgeslopes"
                Tab1 = Globalvalue & "edgeslopes"
                colL = "edgeslopes"
            Case "util"
                Tab1 = UCase(Globalvalue & "utilities")
            Case "land"
                Tab1 = UCase(Globalvalue & "land")
            Case "beside1"
                Tab1 = UCase(Globalvalue & "beside")
                colL = "beside"
            ' No colL is set for the insert controls, so the column chosen earlier in the Case
            ' Else branch is kept.
            Case "existinsert", "desinsert", "structinsert", "existinsertr", "desinsertr", "structinsertr"
                Tab1 = Globalvalue & "sectLayers"
            Case "frbarrier"
                Tab1 = Globalvalue & "GuardRails"
                ' Guard rails use an empty column name, unlike the other named controls.
                colL = ""

        End Select

        ' For land and guard rails, answering No cancels the whole operation: the cursor is reset
        ' and no dialog opens. For every other control, No still opens the dialog with ONE1 = 1.
        If (LCase(ob1.Name) = LCase("land") Or LCase(ob1.Name) = LCase("frbarrier")) And ONE1 = 1 Then
            Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If

        ' RoadSend is shown modally, so the sub returns only after the dialog closes. The shared
        ' variables set above stay as they are while it is open.
        SendForm = New RoadSend()
        SendForm.ShowDialog()

        Exit Sub
L1:
        ' Err.GetException returns the exception behind the current error, so its message can be
        ' shown in place of a bare error number.
        Dim ex As System.Exception 'memorize the exception
        ex = Err.GetException()
        MsgBox(ex.Message, vbExclamation, AppVerName)

    End Sub

End Module
