Option Strict Off
Option Explicit On

''' <summary>
''' The wall offset window. The program only closes it when it shuts down (MODULE11, next to
''' Wallinit); nothing in the sources opens it or gives it controls.
''' </summary>
Friend Class WallOffsetFrm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        Name = "WallOffsetFrm"
        Text = "Wall offset"
    End Sub
End Class
