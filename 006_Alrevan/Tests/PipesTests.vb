Imports Alrevan

''' <summary>Pipelines: the pipelines list and the reports, on the project's .pip database.</summary>
Public Class PipesTests

    ''' <summary>Adds a pipeline of the type through the Pipelines List pane; gives its id.</summary>
    Private Shared Function NewPipeline(ByVal name As String, ByVal type As String) As String
        Session.Execute(900)
        Dim list As PipesList_frm = Session.Panel(Of PipesList_frm)()
        Dim row As Integer = Enumerable.Range(1, list.listpipes.Rows - 1).First(Function(r) list.listpipes.TextMatrix(r, 0) = "")
        If row = list.listpipes.Rows - 1 Then list.listpipes.AddItem("")
        list.listpipes.TextMatrix(row, 0) = name
        list.listpipes.TextMatrix(row, 1) = type
        list.btnOk.PerformClick()
        Return Session.Rows(".pip", "select pipes_id from pipes_list where pipes_name = '" & name & "'").Single()(0)
    End Function

    <Fact>
    Public Sub PipelinesListStoresNamesTypesAndNewIds()
        Session.Run(Sub()
                        Dim a As String = NewPipeline("S" & Guid.NewGuid().ToString("N").Substring(0, 5), "Sewage")
                        Dim b As String = NewPipeline("W" & Guid.NewGuid().ToString("N").Substring(0, 5), "Water Supply")
                        Assert.Equal(Val(a) + 1, Val(b))
                        Assert.Equal({"0", "Round"}, Session.Rows(".pip", "select pipes_type, pipes_profile from pipes_list where pipes_id = " & a).Single())
                        Assert.Equal({"2", "Round"}, Session.Rows(".pip", "select pipes_type, pipes_profile from pipes_list where pipes_id = " & b).Single())
                    End Sub)
    End Sub

    <Fact>
    Public Sub ManholesReportGivesTheDepthsUnderTheGround()
        Session.Run(Sub()
                        Dim name As String = "S" & Guid.NewGuid().ToString("N").Substring(0, 5)
                        Dim id As String = NewPipeline(name, "Sewage")
                        Session.Sql(".pip", "insert into manholes (pipes_id, manholes_name, manholes_st, ground, il_lt, slope, diameter) values " &
                                        "(" & id & ", 'M2', 50, 102.5, '99.5', 1, 200), (" & id & ", 'M1', 0, 102, '100', null, 200)")
                        Session.Execute(904)
                        Dim r As Pipes_reportsA = Session.Panel(Of Pipes_reportsA)()
                        For i As Integer = 0 To r.listPipes.Items.Count - 1
                            r.listPipes.SetItemChecked(i, CStr(r.listPipes.Items(i)) = name)
                        Next
                        r.Reportbutton.PerformClick()
                        Dim rows() As String = File.ReadAllLines(Session.ProjectFile(".erp"))
                        Assert.Equal({"M1", "0.00", "102.00", "100.000", "2.00"}, rows.First(Function(l) l.Trim().StartsWith("M1 ")).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Take(5))
                        Assert.Equal({"M2", "50.00", "102.50", "99.500", "3.00", "1.00"}, rows.First(Function(l) l.Trim().StartsWith("M2 ")).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Take(6))
                    End Sub)
    End Sub
End Class
