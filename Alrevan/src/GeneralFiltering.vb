' Validates the filtering dialog before a filter run: the layer and entity-type list boxes on
' EditFilt must each have a selected item, and each enabled option setting needs its companion
' value. Every failed check shows one message translated through convertstring in the language
' read from the parameters, clears the public ByWindow flag and reports failure. Check_Lists
' covers only the two lists. Check_Filtering_UI_Values repeats those list checks using
' SelectedItems counts, then checks the option settings in a fixed order and stops at the first
' failure.
Option Strict Off
Option Explicit On
Imports MyTopo
Imports DefCivil
Imports AxXtremeSuiteControls
Imports TriangulationLib
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility
Imports Scripting
Imports ACADDOCX3Library
Imports AxXtremeDockingPane
Imports stdole

Partial Module GeneralFiltering


    Dim TempCoord() As Coordinate
    Dim CurTDlist As New List(Of TDpoints)
    ''' <summary>
    ''' Public, so other code can read it; each failed check in this module sets it back to False.
    ''' </summary>
    Public ByWindow As Boolean
    Public WinPoint1(2) As Double
    Public WinPoint2(2) As Double
    Dim ii As Integer
    Dim TotalPoints As Single
    Dim minicad As Object
    Dim maxicad As Object
    Dim Addcounter As Integer
    Dim DPlanesFilteringCount As Short
    Public RLotsFilteringCount As Short
    Dim curX As Double
    Dim curY As Double
    Dim FLG As Short
    Dim TempCount As Single
    Dim Break As Short
    Dim entitiesSelected As FilteringEntitiesSelected
    Public FilteredLots() As RoadLots
    Dim KlonesArr() As Klone
    Dim ZListArr() As Klone

    Private Function Check_Lists() As Boolean
        Dim Ok As Boolean
        Dim sstring As String
        Dim i As Short
        Dim j As Short
        Dim G2 As Parameters
        ' Any runtime error in the counting below jumps to err_, where Ok is still True, so the
        ' function then returns True.
        On Error GoTo err_
        Ok = True

        generalParam.readparameters(G2)

        ''''''''''layers list '''''''''''''''

        i = 0
        ' Counts selected rows by testing each index; only whether the count is zero matters.
        For j = 0 To (EditFilt.LayesList.Items.Count - 1)
            If EditFilt.LayesList.GetSelected(j) = True Then i = i + 1
        Next j
        If i = 0 Then
            MsgBox(convertstring("No layer has been selected", G2.lang), MsgBoxStyle.Critical, AppVerName)
            ByWindow = False
            Return False
        End If
        '''''''Type list ''''''
        i = 0
        For j = 0 To EditFilt.type1.Items.Count - 1
            If EditFilt.type1.GetSelected(j) = True Then i = i + 1
        Next j
        If i = 0 Then
            MsgBox(convertstring("No entity type has been selected", G2.lang), MsgBoxStyle.Critical, AppVerName)
            ByWindow = False
            Return False
        End If
err_:
        Return Ok


    End Function
    Function Check_Filtering_UI_Values() As Boolean
        Dim G2 As Parameters
        Dim ok As Boolean

        ok = True
        generalParam.readparameters(G2)

        ''''''''''layers list '''''''''''''''
        If EditFilt.LayesList.SelectedItems.Count = 0 Then
            MsgBox(convertstring("No layer has been selected", G2.lang), MsgBoxStyle.Critical, AppVerName)
            ByWindow = False
            ok = False
            ' Exit Function returns the function's own unassigned result, which is False for a
            ' Boolean, not ok; so each early exit reports failure.
            Exit Function
        End If
        '''''''Type list ''''''
        If EditFilt.type1.SelectedItems.Count = 0 Then
            MsgBox(convertstring("No entity type has been selected", G2.lang), MsgBoxStyle.Critical, AppVerName)
            ByWindow = False
            ok = False
            Exit Function
        End If

        ' The distance text is checked only when the reduce flag equals 1; text that is not
        ' numeric fails, and so does empty or all-blank text.
        If chk_ReducePolyPointsSt = 1 Then
            If Not IsNumeric(txtPolyMinDistanceSt) Or PortVal(txtPolyMinDistanceSt) = NOTHING Or Trim(txtPolyMinDistanceSt) = "" Then
                MsgBox(convertstring("You did not choose a minimum distance for polylines points", G2.lang), MsgBoxStyle.Critical, AppVerName)
                ByWindow = False
                ok = False
                Exit Function
            End If
        End If

        If chkNamesSt = 1 Then
            If Not IsNumeric(txtRadiusSt) Or PortVal(txtRadiusSt) = NOTHING Then
                MsgBox(convertstring("You did not choose a scan radius for the names", G2.lang), MsgBoxStyle.Critical, AppVerName)
                ByWindow = False
                ok = False
                Exit Function
            End If
        End If

        If chkHeightsSt = 1 Then
            If Not IsNumeric(txtZreadiusSt) Or PortVal(txtZreadiusSt) = NOTHING Then
                MsgBox(convertstring("You did not choose a scan radius for the heights", G2.lang), MsgBoxStyle.Critical, AppVerName)
                ByWindow = False
                ok = False
                Exit Function
            End If
        End If


        ' When chkNamesSt is set, the radius check above runs first, so a bad radius is reported
        ' before a missing names layer; Trim makes an all-spaces layer name count as empty.
        If chkNamesSt = 1 And Trim(lstNamesSt) = "" Then
            MsgBox(convertstring("When using Points names layer,", G2.lang) + vbCr + convertstring("you must choose the specific names layer!", G2.lang), MsgBoxStyle.Critical, AppVerName)
            ByWindow = False
            ok = False
            Exit Function
        End If
        If chkPlaneNameSt = 1 And Trim(lstPlaneNameSt) = "" Then
            MsgBox(convertstring("When using Plane name layer,", G2.lang) + vbCr + convertstring("you must choose the specific names layer!", G2.lang), MsgBoxStyle.Critical, AppVerName)
            ByWindow = False
            ok = False
            Exit Function
        End If

        If chkHeightsSt = 1 And Trim(lstHeightsSt) = "" Then
            MsgBox(convertstring("When using Points heights layer,", G2.lang) + vbCr + convertstring("you must choose the specific heights layer!", G2.lang), MsgBoxStyle.Critical, AppVerName)
            ByWindow = False
            ok = False
            Exit Function
        End If

        ' Reached only when every check passed, so ok is still True.
        Return ok
    End Function

End Module
