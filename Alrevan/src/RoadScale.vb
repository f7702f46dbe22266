Option Strict Off
Option Explicit On

''' <summary>
''' The scale dialog of the drawings to scale (DXF files, also the "print to scale" ones): the
''' wall profile or wall section (WallSect1 = 1, which its callers leave set), the road's long section (LongOrCross, before it) or the
''' road's cross sections (otherwise, by CrossDxfMany, which asks for the file itself). The
''' scales are length 1: and height 1:.
''' </summary>
Friend Class RoadScale
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
    End Sub

    ''' <summary>The walls vertical alignment screen is open (its profile is the wall drawing to scale).</summary>
    Private Function WallProfileShown() As Boolean
        Return Longtdu IsNot Nothing AndAlso Not Longtdu.IsDisposed AndAlso Longtdu.ViewMode = FormViewMode.vmWallsVertical
    End Function

    ''' <summary>Scale and height of the road's profile (roadslist ScaVer, SchVer).</summary>
    Private Function RoadScales() As String()
        Dim r() As String = {"1000", "100"}
        Try
            Dim qd As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pRoad Text; select ScaVer, SchVer from roadslist where road=[pRoad]")
            qd.Parameters("pRoad").Value = Globalvalue
            Dim rs As DAO.Recordset = qd.OpenRecordset()
            If Not rs.EOF Then
                If Val(rs.Fields(0).Value & "") > 0 Then r(0) = rs.Fields(0).Value
                If Val(rs.Fields(1).Value & "") > 0 Then r(1) = rs.Fields(1).Value
            End If
        Catch
        End Try
        Return r
    End Function

    Private Sub RoadScale_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        If WallSect1 = 1 And Not LongOrCross Then
            Text = " Wall DXF"
            txtLength.Text = If(p.WallVerticalLength > 0, p.WallVerticalLength, 100)
            txtHeight.Text = If(p.WallVerticalHeight > 0, p.WallVerticalHeight, 100)
            txtFile.Text = project & "_" & SpecialValue & ".dxf"
        ElseIf LongOrCross Then
            Text = If(PrintSect = 2, " Print to scale", " Vertical alignment DXF")
            Dim s() As String = RoadScales()
            txtLength.Text = s(0) : txtHeight.Text = s(1)
            txtFile.Text = project & "_" & Globalvalue & "_ver.dxf"
        Else
            Text = " Cross sections to scale"
            txtLength.Text = If(p.ScaC > 0, p.ScaC, 100)
            txtHeight.Text = If(p.SchC > 0, p.SchC, 100)
            txtFile.Visible = False : Browsebutton.Visible = False
        End If
    End Sub

    Private Sub Browsebutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Browsebutton.Click
        Using d As New SaveFileDialog With {.Filter = "DXF files (*.dxf)|*.dxf|All files (*.*)|*.*", .FileName = txtFile.Text}
            If d.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = d.FileName
        End Using
    End Sub

    ''' <summary>The road's long section (LONGEXIST, LONGDES, its sections and centre line) to FileName.</summary>
    Private Sub RoadLongDxf(ByVal FileName As String, ByVal sca As Single, ByVal sch As Single)
        Dim es As New List(Of Single) From {0}, ee As New List(Of Single) From {0}
        Dim qd As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pRoad Text; select st, elevation from LONGEXIST where road=[pRoad] order by indexput")
        qd.Parameters("pRoad").Value = Globalvalue
        Dim rs As DAO.Recordset = qd.OpenRecordset()
        Do While Not rs.EOF
            If Not IsDBNull(rs.Fields(0).Value) Then es.Add(MyCsng(rs.Fields(0).Value & "")) : ee.Add(MyCsng(rs.Fields(1).Value & ""))
            rs.MoveNext()
        Loop
        Dim ds(), de(), dt() As Single, nd As Short
        GetDesCl2(ds, de, dt, nd, Globalvalue)
        Dim nm() As String, st() As Single, ns As Short
        SectArray(Globalvalue, nm, st, ns, False)
        Dim ip() As String, X(), Y() As Double, clo(), r(), clo2() As Single, n As Short
        GEtRoadData(ip, X, Y, clo, r, clo2, n, Globalvalue, False, Globalvalue)
        Dim datum As Object = 0
        longROAD2(FileName, 0, st, nm, ns, es.ToArray(), ee.ToArray(), es.Count - 1, ds, de, dt, nd, X, Y, clo, r, clo2, n, sca, sch, datum, 0, 0)
        qd = db.CreateQueryDef("", "PARAMETERS pSca Text, pSch Text, pRoad Text; update roadslist set ScaVer=[pSca], SchVer=[pSch] where road=[pRoad]")
        qd.Parameters("pSca").Value = txtLength.Text : qd.Parameters("pSch").Value = txtHeight.Text : qd.Parameters("pRoad").Value = Globalvalue
        qd.Execute()
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim p As GeneralParameters.Parameters
        Dim sca As Single = ROADS.PortVal(txtLength.Text), sch As Single = ROADS.PortVal(txtHeight.Text)
        GlobalParams.generalParam.readparameters(p)
        Try
            Cursor.Current = Cursors.WaitCursor
            If WallSect1 = 1 And Not LongOrCross Then
                If WallProfileShown() Then
                    Walls.WallDxf(txtFile.Text, sca, sch)
                Else
                    FileCopy(AppPath & "\wall.dxf", txtFile.Text)
                End If
            ElseIf LongOrCross Then
                RoadLongDxf(txtFile.Text, sca, sch)
            Else
                p.ScaC = sca : p.SchC = sch
                GlobalParams.generalParam.writeparameters(p)
                Dim nm() As String, st() As Single, ns As Short
                SectArray(Globalvalue, nm, st, ns, False)
                If ns > 0 Then CrossDxfMany(st, nm, 0, 0, sca, sch)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, AppVerName)
        Finally
            Cursor.Current = Cursors.Default
        End Try
        Me.Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub
End Class
