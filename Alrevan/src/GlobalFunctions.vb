Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Globalization

''' <summary>
''' Start-up measures, the data folder, and small array and file helpers used by every area.
''' </summary>
Module GlobalFunctions

    ''' <summary>
    ''' Sets the screen measures in GlobalParams from the primary screen's DPI. Main1 calls it
    ''' before any window is made.
    ''' </summary>
    Public Sub Init()
        Try
            Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
                GlobalParams.DPI_Scale = CInt(g.DpiX)
            End Using
        Catch ex As Exception
            GlobalParams.DPI_Scale = 96
        End Try
        If GlobalParams.DPI_Scale <= 0 Then GlobalParams.DPI_Scale = 96
        GlobalParams.DPI_Font = If(GlobalParams.DPI_Scale >= 120, 120, 96)
        GlobalParams.formScaleFactorW = GlobalParams.DPI_Scale / 96.0F
        GlobalParams.formScaleFactorH = GlobalParams.formScaleFactorW
        Dim icon As Integer = CInt(16 * GlobalParams.formScaleFactorW)
        GlobalParams.imageScalingSize = New System.Drawing.Size(icon, icon)
        GlobalParams.fontModeBox = New System.Drawing.Font("Microsoft Sans Serif", 8.25F * Math.Max(1.0F, GlobalParams.formScaleFactorW * 0.9F), System.Drawing.FontStyle.Regular)
        GlobalParams.panesRightWidth = CInt(300 * GlobalParams.formScaleFactorW)
        GlobalParams.panesBottomHeight = CInt(250 * GlobalParams.formScaleFactorH)
    End Sub

    ''' <summary>
    ''' The data folder (AppPath): the PathData value that setup writes under the App Paths key,
    ''' else the PathData of the [AlreVan] section of system.ini, else the program's own folder,
    ''' where the build puts the prototype files.
    ''' </summary>
    Public Function GetLocalPath() As String
        Dim pathData As String = ""
        Try
            Dim hklm As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
            Dim regkey As Microsoft.Win32.RegistryKey = hklm.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\SDCAD.exe")
            If regkey Is Nothing Then regkey = hklm.OpenSubKey("SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\App Paths\SDCAD.exe")
            If regkey IsNot Nothing Then
                pathData = CStr(regkey.GetValue("PathData", ""))
                regkey.Close()
            End If
        Catch ex As Exception
            pathData = ""
        End Try
        If pathData = "" Then pathData = CStr(MODULE11.getdatafromINI("PathData"))
        If pathData = "" OrElse pathData = "False" Then pathData = My.Application.Info.DirectoryPath
        Return pathData.TrimEnd("\"c, "/"c)
    End Function

    Public Function GetDirectortFromPath(ByVal FullPath As String) As String
        If FullPath Is Nothing OrElse FullPath = "" Then Return ""
        Dim i As Integer = Math.Max(FullPath.LastIndexOf("\"c), FullPath.LastIndexOf("/"c))
        If i < 0 Then Return ""
        Return FullPath.Substring(0, i)
    End Function

    Public Sub SWAP(Of T)(ByRef a As T, ByRef b As T)
        Dim c As T = a
        a = b
        b = c
    End Sub

    ''' <summary>Target becomes a copy of Source (Nothing when Source is Nothing).</summary>
    Public Sub ArrayCopy(ByVal Source As Array, ByRef Target As Object)
        If Source Is Nothing Then
            Target = Nothing
        Else
            Target = Source.Clone()
        End If
    End Sub

    Public Sub ArrayCopy(Of T)(ByVal Source() As T, ByRef Target() As T)
        Target = If(Source Is Nothing, Nothing, CType(Source.Clone(), T()))
    End Sub

    ''' <summary>
    ''' Icon size of a command bar set, from the screen scale (16 pixels at 96 DPI).
    ''' </summary>
    Public Sub SetCommnandBarIconsSize(ByVal Bars As Object)
        Try
            Bars.Options.SetIconSize(True, GlobalParams.imageScalingSize.Width, GlobalParams.imageScalingSize.Height)
            Bars.Options.SetIconSize(False, GlobalParams.imageScalingSize.Width, GlobalParams.imageScalingSize.Height)
        Catch ex As Exception
            Logger.LogError("SetCommnandBarIconsSize: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a triangulated surface as the IFC export (part 004) reads it: the points file (.cor,
    ''' .dor: one point a line "x y z", z in hundredths as stored) into X, Y, Z and the triangles
    ''' file (.tri, .dri: one triangle a line, the 0-based line numbers of its three points in the
    ''' points file) into T1, T2, T3. Arrays are 1-based (the point on line n, 0-based, is X(n + 1); the
    ''' triangles' numbers are raised by one to match) and keep the element type the caller
    ''' declared. PointsCount and TrianglesCount receive the counts; a missing file gives none.
    ''' </summary>
    Public Sub ReadFromFiles(ByRef X As Object, ByRef Y As Object, ByRef Z As Object, ByRef T1 As Object, ByRef T2 As Object, ByRef T3 As Object, ByVal PointsFile As String, ByVal TrianglesFile As String, ByRef PointsCount As Object, ByRef TrianglesCount As Object)
        Dim pts As List(Of Double()) = ReadRows(PointsFile, 3)
        Dim tri As List(Of Double()) = ReadRows(TrianglesFile, 3)
        X = NewArray(X, GetType(Double), pts.Count) : Y = NewArray(Y, GetType(Double), pts.Count) : Z = NewArray(Z, GetType(Single), pts.Count)
        T1 = NewArray(T1, GetType(Integer), tri.Count) : T2 = NewArray(T2, GetType(Integer), tri.Count) : T3 = NewArray(T3, GetType(Integer), tri.Count)
        For i As Integer = 0 To pts.Count - 1
            X(i + 1) = pts(i)(0) : Y(i + 1) = pts(i)(1) : Z(i + 1) = pts(i)(2)
        Next
        For i As Integer = 0 To tri.Count - 1
            T1(i + 1) = CInt(tri(i)(0)) + 1 : T2(i + 1) = CInt(tri(i)(1)) + 1 : T3(i + 1) = CInt(tri(i)(2)) + 1
        Next
        PointsCount = pts.Count
        TrianglesCount = tri.Count
    End Sub

    Private Function NewArray(ByVal Template As Object, ByVal Fallback As Type, ByVal Count As Integer) As Array
        Dim t As Type = If(TypeOf Template Is Array, Template.GetType().GetElementType(), Fallback)
        Return Array.CreateInstance(t, Count + 1)
    End Function

    Private Function ReadRows(ByVal FileName As String, ByVal Columns As Integer) As List(Of Double())
        Dim rows As New List(Of Double())
        If FileName = "" OrElse Not File.Exists(FileName) Then Return rows
        For Each line As String In File.ReadAllLines(FileName)
            Dim parts() As String = line.Split(New Char() {" "c, ","c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length < Columns Then Continue For
            Dim v(Columns - 1) As Double
            For c As Integer = 0 To Columns - 1
                Double.TryParse(parts(c), NumberStyles.Float, CultureInfo.InvariantCulture, v(c))
            Next
            rows.Add(v)
        Next
        Return rows
    End Function
End Module
