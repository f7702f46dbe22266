' Edits the Discharge value of each manhole belonging to a pipe chosen from a combo box, using a
' two-column grid of manhole names and discharges. The Load handler opens the pipes database,
' fills the combo, and selects the current pipe, which fires the selection handler to fill the
' grid. Before loading a new pipe, the selection handler writes the grid back for the pipe named
' in pipesname. The OK button also writes the grid back, and closing the form closes the database.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Friend Class pipes_float
	Inherits System.Windows.Forms.Form
	'Variabili per dialogo pluviale
	Dim pipesname As String
	''' <summary>
	''' Set to 1 after the first pipe is loaded, so later selection changes save the previous grid
	''' before replacing it. Reset on close so a reopened form does not save on its first load.
	''' </summary>
	Dim flagon As Short
	''' <summary>
	''' Looks up the pipe id for pipesname and opens its manholes in manholes_st order, the same
	''' order the selection handler used to fill the grid. It then pairs grid row n with the n-th
	''' record. Any error ends the routine without a message.
	''' </summary>
	Public Sub Updatefloat(ByRef pipesdb As DAO.Database)
        '------------------------------------------------------
        'Routine di aggiornamento del database
        '------------------------------------------------------
        On Error GoTo errosub
        Dim db, ricercapluvialidel, defpluvialidel
        'ricerco ID tabella e campo
        defpluvialidel = pipesdb.CreateQueryDef("", "PARAMETERS pname Text ( 255 ); select distinct pipes_id from pipes_list WHERE pipes_name=[pname]")
        CType(defpluvialidel, DAO.QueryDef).Parameters("pname").Value = pipesname
        ricercapluvialidel = defpluvialidel.OpenRecordset
        '--------------------------
        If ricercapluvialidel.RecordCount = 0 Then Exit Sub
        ricercapluvialidel.MoveFirst()
        Dim id
        id = ricercapluvialidel.Fields("pipes_id").Value
        Dim rec As DAO.Recordset
        Dim defmanholes
        defmanholes = pipesdb.CreateQueryDef("", "select * from manholes where pipes_id=" & id & " ORDER BY manholes_st ASC")
        rec = defmanholes.OpenRecordset
        If rec.RecordCount = 0 Then Exit Sub
        ' Moving to the last record and back fully populates the recordset before it is walked.
        rec.MoveLast()
        rec.MoveFirst()
        With listfloat
            For db = 1 To .Rows - 1
                rec.Edit()
                If Trim(.get_TextMatrix(db, 1)) <> "" Then
                    rec.Fields("Discharge").Value = .get_TextMatrix(db, 1)
                Else
                    ' A blank cell is stored as a single space, not as an empty value.
                    rec.Fields("Discharge").Value = " "
                End If
                rec.Update()
                rec.MoveNext()
            Next db
        End With
        defpluvialidel = Nothing
        defmanholes = Nothing
        Exit Sub
        '--------------------------
errosub:
    End Sub
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        Dim genparam As GeneralParameters.Parameters
        'Impostazione variabile pluviale corrente
        On Error GoTo errore
        GlobalParams.generalParam.readparameters(genparam)
        Dim IdPIPES As Short
        Dim ChkPipes, rec As DAO.Recordset
        Dim manhole_count
        Dim i As Short
        Dim mancheckobj
        Dim chekmanobj
        Dim statomenolista As Short
        'Se e' la prima volta di chiusura updatefloat
        If flagon = 1 Then
            Call Updatefloat(pipes.pipesdb)
            ' The upper bound is evaluated once, so removing row 2 repeatedly leaves only rows 0
            ' and 1. For example, 5 rows means 3 removals, leaving 2.
            For statomenolista = 2 To listfloat.Rows - 1
                Call listfloat.RemoveItem(2)
            Next statomenolista
            listfloat.set_TextMatrix(1, 1, "")
        End If
        flagon = 1
        For statomenolista = 2 To listfloat.Rows - 1
            Call listfloat.RemoveItem(2)
        Next statomenolista
        listfloat.set_TextMatrix(1, 0, "")
        listfloat.set_TextMatrix(1, 1, "")
        pipesname = Combo1.Text
        chekmanobj = pipes.pipesdb.CreateQueryDef("", "PARAMETERS pname Text ( 255 ); select distinct pipes_id from pipes_list WHERE pipes_name=[pname]")
        CType(chekmanobj, DAO.QueryDef).Parameters("pname").Value = pipesname
        ChkPipes = chekmanobj.OpenRecordset
        If ChkPipes.RecordCount = 0 Then Exit Sub
        ChkPipes.MoveFirst()
        IdPIPES = ChkPipes.Fields("pipes_id").Value
        'ricerco ID nodes - pipes
        mancheckobj = pipes.pipesdb.CreateQueryDef("", "select * FROM manholes WHERE pipes_id=" & IdPIPES & " ORDER BY manholes_st ASC")
        rec = mancheckobj.OpenRecordset
        If rec.RecordCount <> 0 Then
            ' RecordCount is read only after MoveLast, so it gives the full manhole count.
            rec.MoveLast()
            manhole_count = rec.RecordCount
            rec.MoveFirst()
            For i = 1 To manhole_count
                ' Row 1 survives the clearing, so new rows are added only from the second manhole
                ' onward.
                If listfloat.Rows - 1 < i Then
                    listfloat.AddItem("", 0)
                End If
                If Not IsDBNull(rec.Fields("manholes_name").Value) Then
                    listfloat.set_TextMatrix(i, 0, rec.Fields("manholes_name").Value)
                End If
                If Not IsDBNull(rec.Fields("Discharge").Value) Then
                    listfloat.set_TextMatrix(i, 1, rec.Fields("Discharge").Value)
                End If
                ' Advancing only before the last manhole keeps the cursor off EOF.
                If i < manhole_count Then
                    rec.MoveNext()
                End If
            Next i
            ' Leaves one empty row after the last manhole.
            listfloat.AddItem("", 0)
        End If
        chekmanobj = Nothing
        mancheckobj = Nothing
        Exit Sub
' Reached only when an error occurs.
errore:
        MsgBox(Err.Description)
        ' Clearing the name stops a later save from writing this grid to the pipe that failed to
        ' load.
        pipesname = ""
        chekmanobj = Nothing
        mancheckobj = Nothing
    End Sub
    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub
	
    Private Sub pipes_float_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo errore
        ' When AppVerEnum is 0, one icon resource is used; otherwise, the other one.
        If AppVerEnum = 0 Then
            Me.Icon = My.Resources.CC10
        Else
            Me.Icon = My.Resources.zwcadcivil
        End If
        ' Load database
        Call PipelinesDB.OpenpipesDB(pipes.pipesdb)
        Call PipelinesDB.Check_pipesDB(pipes.pipesdb)
        ' istanzio recordset per navigazione
        Dim pluvialir As DAO.Recordset
        ' Apro i record
        pluvialir = pipes.pipesdb.OpenRecordset("pipes_list", DAO.RecordsetTypeEnum.dbOpenTable)
        If pluvialir.RecordCount = 0 Then Exit Sub
        Dim ContRec
        Dim MancheckObj As DAO.QueryDef
        Dim rec As DAO.Recordset
        pluvialir.MoveFirst()
        ' Combo items are set by position, and filling stops at the first record whose pipe name
        ' is null.
        Do Until pluvialir.EOF
            'Carico campo PLUVIALI
            If Not IsDBNull(pluvialir.Fields("pipes_name").Value) Then
                ContRec = ContRec + 1
                VB6.SetItemString(Combo1, ContRec - 1, pluvialir.Fields("pipes_name").Value)
            Else
                Exit Do
            End If
            pluvialir.MoveNext()
        Loop
        'carico combo pluviali
        If pluvialir.RecordCount <> 0 Then
            'se modifico valori per currentpluviale
            MancheckObj = pipes.pipesdb.CreateQueryDef("", "select distinct pipes_name from pipes_list where pipes_id =" & pipes.Currentpipe)
            rec = MancheckObj.OpenRecordset()
            If rec.RecordCount = 0 Then
                Combo1.SelectedIndex = 0
            Else
                rec.MoveFirst()
                ' If the name is not among the combo items, nothing is selected and the grid stays
                ' empty.
                For ContRec = 0 To Combo1.Items.Count - 1
                    If VB6.GetItemString(Combo1, ContRec) = rec.Fields("pipes_name").Value Then
                        Combo1.SelectedIndex = ContRec
                        Exit For
                    End If
                Next ContRec
            End If
        Else
            Combo1.SelectedIndex = 0
        End If
        Exit Sub
errore:
        MsgBox(Err.Description)
    End Sub
	
    Private Sub pipes_float_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo errore
        flagon = 0
        Call PipelinesDB.Closepipesdb(pipes.pipesdb)
        Exit Sub
errore:
        ' The database is closed on the error path as well.
        Call PipelinesDB.Closepipesdb(pipes.pipesdb)
    End Sub
    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        On Error GoTo errore
        ' Saving happens before Close, because closing the form closes the database.
        Call Updatefloat(pipes.pipesdb)
        Me.Close()
        Exit Sub
errore:
    End Sub
End Class
