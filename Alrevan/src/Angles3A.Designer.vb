<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Angles3A
    Inherits CogoPanel

    Public A As CogoPoint
    Public B As CogoPoint
    Public C As CogoPoint
    Public RA As TextBox
    Public RB As TextBox
    Public RC As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "Angles3A"
        Text = "Intersection - 3 Angles"
        A = AddPoint("Point A")
        B = AddPoint("Point B")
        C = AddPoint("Point C")
        RA = AddValue("Reading to A")
        RB = AddValue("Reading to B")
        RC = AddValue("Reading to C")
    End Sub
End Class
