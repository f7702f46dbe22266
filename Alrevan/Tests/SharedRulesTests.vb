Imports System.Globalization
Imports System.Threading
Imports Alrevan

''' <summary>Rules of the code that every part of the program shares.</summary>
Public Class SharedRulesTests

    <Fact>
    Public Sub SettingsAreTheCurrentProjectsPr1()
        Session.Run(Sub()
                        Dim saved As String = MODULE11.project
                        Try
                            MODULE11.project = MODULE11.AppPath & "\A"
                            Dim p As GeneralParameters.Parameters
                            p.lang = 3
                            GlobalParams.generalParam.writeparameters(p)
                            Assert.True(File.Exists(Path.Combine(MODULE11.AppPath, "A.pr1")))
                            Dim q As GeneralParameters.Parameters
                            MODULE11.project = MODULE11.AppPath & "\B"
                            GlobalParams.generalParam.readparameters(q)
                            Assert.Equal(0S, q.lang)
                            MODULE11.project = MODULE11.AppPath & "\A"
                            GlobalParams.generalParam.readparameters(q)
                            Assert.Equal(3S, q.lang)
                        Finally
                            MODULE11.project = saved
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub SurfaceFilesReadAsTheIfcExportWritesThem()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "AlrevanTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllLines(Path.Combine(dir, "s.cor"), {"0 0 100", "10 0 200", "0 10 300"})
        File.WriteAllLines(Path.Combine(dir, "s.tri"), {"2 0 1"})
        Dim x(0), y(0) As Double, z(0) As Single, t1(0), t2(0), t3(0) As Integer, np, nt As Integer
        GlobalFunctions.ReadFromFiles(x, y, z, t1, t2, t3, Path.Combine(dir, "s.cor"), Path.Combine(dir, "s.tri"), np, nt)
        Assert.Equal({3, 1}, {np, nt})
        Assert.Equal({300.0F, 100.0F, 200.0F}, {z(t1(1)), z(t2(1)), z(t3(1))})
        Assert.Equal(10.0, x(t3(1)))
    End Sub

    ''' <summary>A cross is two lines: the drawing's lines and sequence keep both, one after the other.</summary>
    <Fact>
    Public Sub CrossKeepsBothOfItsLines()
        Session.Run(Sub()
                        Dim extents As DXFINVB.LogRECT = MODULE11.EXTENTS_MAX
                        Try
                            nDXFINVB.ninitDB(1)
                            current.current_cross(10, 20, 3)
                            Assert.Equal(2, nDXFINVB.nSeqID)
                            Assert.Equal({1, 2}, {nDXFINVB.nSequence(1).EntityID, nDXFINVB.nSequence(2).EntityID})
                            Assert.Equal({10.0F, 10.0F}, {nDXFINVB.nlines(1).EndPts.left_Renamed, nDXFINVB.nlines(1).EndPts.right_Renamed})
                            Assert.Equal({20.0F, 20.0F}, {nDXFINVB.nlines(2).EndPts.Top, nDXFINVB.nlines(2).EndPts.bottom})
                        Finally
                            MODULE11.EXTENTS_MAX = extents
                        End Try
                    End Sub)
    End Sub

    ''' <summary>A DXF polyline loads as its segments, and the drawing sequence leads to each, first to last.</summary>
    <Fact>
    Public Sub DxfPolylineKeepsEverySegmentInSequence()
        Session.Run(Sub()
                        Dim f As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dxf")
                        ' A polyline of n segments from (0, 0) along x; the x where the sequence's first and last segments start.
                        Dim ends = Function(n As Integer) As Single()
                                       File.WriteAllLines(f, {"0", "SECTION", "2", "ENTITIES", "0", "POLYLINE", "8", "0", "70", "0"}.Concat(Enumerable.Range(0, n + 1).SelectMany(Function(i) {"0", "VERTEX", "8", "0", "10", CStr(i), "20", "0"})).Concat({"0", "SEQEND", "0", "ENDSEC", "0", "EOF"}))
                                       nDXFINVB.ninitDB(1)
                                       Assert.Equal(CShort(True), nDXFINVB.nloadDXF(f))
                                       Assert.Equal(n, nDXFINVB.nSeqID)
                                       Return {nDXFINVB.nPolynlines(nDXFINVB.nSequence(1).EntityID).EndPts.left_Renamed, nDXFINVB.nPolynlines(nDXFINVB.nSequence(n).EntityID).EndPts.left_Renamed}
                                   End Function
                        Try
                            Assert.Equal({0.0F, 2.0F}, ends(3))
                        Finally
                            nDXFINVB.ninitDB(1)
                            File.Delete(f)
                        End Try
                    End Sub)
    End Sub

    ''' <summary>A line drawn straight into the CAD runs from (left, bottom) to (right, top).</summary>
    <Fact>
    Public Sub PolylineRunsFromItsFirstCornerToItsSecond()
        Session.Run(Sub()
                        current.Current_polyline(1.0, 2.0, 3.0, 4.0, 7)
                        Dim l As Object = CType(acadapp.ActiveDocument.ModelSpace, IEnumerable).Cast(Of Object).Last()
                        l.Delete()
                        Assert.Equal({1.0, 2.0, 0, 3.0, 4.0, 0}, CType(l.StartPoint, Double()).Concat(CType(l.EndPoint, Double())))
                    End Sub)
    End Sub

    <Fact>
    Public Sub NumbersAreTextWithAPointInAnyCulture()
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Assert.Equal("12.5", GlobalStringFunctions.ConvertPoint("12,5"))
            Assert.Equal("12.5", GlobalStringFunctions.ConvertPoint(12.5))
            Assert.Equal("12.50", GlobalStringFunctions.makestring(12.5))
            Assert.Equal("1234.500", GlobalStringFunctions.makeC("1234,5"))
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
