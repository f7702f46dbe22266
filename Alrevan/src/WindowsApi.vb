Option Strict Off
Option Explicit On

''' <summary>
''' Windows functions and records that the drawing code calls and no other file declares
''' (served on Mono by libwinapi.so through the dllmap entries of the program's config).
''' </summary>
Module WindowsApi
    Public Const WM_CLOSE As Integer = &H10

    Public Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure

    Public Structure rect
        Dim left_Renamed As Integer
        Dim Top As Integer
        Dim right_Renamed As Integer
        Dim bottom As Integer
    End Structure

    Public Structure TEXTMETRIC
        Dim tmHeight As Integer
        Dim tmAscent As Integer
        Dim tmDescent As Integer
        Dim tmInternalLeading As Integer
        Dim tmExternalLeading As Integer
        Dim tmAveCharWidth As Integer
        Dim tmMaxCharWidth As Integer
        Dim tmWeight As Integer
        Dim tmOverhang As Integer
        Dim tmDigitizedAspectX As Integer
        Dim tmDigitizedAspectY As Integer
        Dim tmFirstChar As Byte
        Dim tmLastChar As Byte
        Dim tmDefaultChar As Byte
        Dim tmBreakChar As Byte
        Dim tmItalic As Byte
        Dim tmUnderlined As Byte
        Dim tmStruckOut As Byte
        Dim tmPitchAndFamily As Byte
        Dim tmCharSet As Byte
    End Structure

    Public Enum GetSystemMetrics_SMCONSTANTS As Integer
        SM_CXSCREEN = 0
        SM_CYSCREEN = 1
        SM_MOUSEPRESENT = 19
    End Enum

    Public Declare Function GetVersion Lib "kernel32" () As Integer
    Public Declare Function GetClientRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As rect) As Integer
    Public Declare Function GetTextMetrics Lib "gdi32" Alias "GetTextMetricsA" (ByVal hdc As Integer, ByRef lpMetrics As TEXTMETRIC) As Integer
    Public Declare Function CloseMetaFile Lib "gdi32" (ByVal hMF As Integer) As Integer
End Module
