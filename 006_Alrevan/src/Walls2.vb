Option Strict Off
Option Explicit On

''' <summary>
''' The walls of the project: the current wall (SpecialValue, its id as in wallslist.name), which
''' screen opened the wall dimensions (SenderOfWall), and the wall tables of the roads database.
''' wallslist holds a row per wall: id (name), display name (wallname), number of wall sections
''' (wallinfo), zero level (WallYMin), the road it belongs to (road), its format (walltype), and the
''' prefix and first number of its turns (prefix, firstturn). A wall's horizontal alignment is kept
''' in centerlines under its id, as a road's is.
''' </summary>
Public Module Walls2

    Public SpecialValue As String = ""
    Public SenderOfWall As Short
    Public SenderOfStatOption As Short

    ''' <summary>The display names of the walls, by id; one empty name when there is none.</summary>
    Public Function GetWallsDisplayNames() As String()
        Dim l As New List(Of String)
        Try
            If FindDbTable("wallslist", "") Then
                Dim rs As DAO.Recordset = db.OpenRecordset("select * from wallslist order by name")
                Do While Not rs.EOF
                    l.Add(rs.Fields("wallname").Value & "")
                    rs.MoveNext()
                Loop
                rs.Close()
            End If
        Catch
        End Try
        If l.Count = 0 Then l.Add("")
        Return l.ToArray()
    End Function

    Private Sub NewTable(ByVal name As String, ByVal ParamArray cols() As String)
        If FindDbTable(name, "") Then Exit Sub
        Dim td As DAO.TableDef = db.CreateTableDef(name)
        For Each c As String In cols
            Dim p() As String = c.Split(":"c)
            If p.Length = 1 Then
                td.Fields.Append(td.CreateField(p(0), DAO.DataTypeEnum.dbText, 50))
            Else
                td.Fields.Append(td.CreateField(p(0), DAO.DataTypeEnum.dbInteger))
            End If
        Next
        db.TableDefs.Append(td)
    End Sub

    ''' <summary>Makes the walls list when the database has none.</summary>
    Public Sub CreateWalls()
        On Error Resume Next
        NewTable("wallslist", "name", "wallname", "wallinfo", "WallYMin:i")
        AddToWalls()
    End Sub

    ''' <summary>Adds to the walls list the columns an older database lacks.</summary>
    Public Sub AddToWalls()
        On Error Resume Next
        If Not FindDbTable("wallslist", "") Then Exit Sub
        Dim td As DAO.TableDef = db.TableDefs("wallslist")
        For Each c As String In New String() {"WallYMin:i", "road", "walltype:i", "prefix", "firstturn:i"}
            Dim p() As String = c.Split(":"c)
            If Not FindDbTable("wallslist", p(0)) Then
                td.Fields.Append(If(p.Length = 1, td.CreateField(p(0), DAO.DataTypeEnum.dbText, 50), td.CreateField(p(0), DAO.DataTypeEnum.dbInteger)))
            End If
        Next
    End Sub

    ''' <summary>Makes the walls' tables that the database lacks.</summary>
    Public Sub CreateWallDB()
        On Error Resume Next
        CreateWalls()
        NewTable("walldata", "road", "st", "walltop", "wallfront", "wallbase", "indexput:i")
        For Each t As String In New String() {"wallDES", "WaLLExist", "wallfrontdes", "wallelev"}
            NewTable(t, "road", "st", "elevation", "indexput:i")
        Next
        CreateWA2()
    End Sub

    ''' <summary>Makes the wall dimensions table (road, eight packed rows of the dimensions grid, wall, station).</summary>
    Public Sub CreateWA2()
        On Error Resume Next
        NewTable("walldimen", "road", "d1", "d2", "d3", "d4", "d5", "d6", "d7", "d8", "WALL", "st")
    End Sub

End Module
