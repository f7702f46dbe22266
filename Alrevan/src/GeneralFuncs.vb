' Holds one project-wide FillColor value that any code can read or set.
Imports System.Windows.Forms
Imports System.Drawing

Module GeneralFuncs
    Public FillColor As Color

 
End Module
