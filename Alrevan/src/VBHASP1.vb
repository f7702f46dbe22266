''' <summary>
''' Reads the general parameters, finds the civil licence path and, when one is found, gets a type
''' code from CheckCivilLic. That code either ends the program or sets the RoadVer, PipeVer and
''' LiteVer flags. GasVer is always set, and any error is shown in a message box.
''' </summary>
Module LicenseMainTrialActivation
    Public Function Chekplug(ByRef startunloaded As Boolean) As Object


        On Error GoTo Chekpluge
        Dim param As GeneralParameters.Parameters
        generalParam.readparameters(param)
        Dim bIsDirExist As Boolean = False


        CivilLicensePath = FindCivilLicPath(bIsDirExist)

        startunloaded = True

        Logger.LogInfo("CivilLicensePath = " & CivilLicensePath)

        Dim type As Short
        If CivilLicensePath <> "" Then type = CheckCivilLic(CivilLicensePath)

        GasVer = True

        ' type stays 0 when no path is found, so the start form is closed and End stops the
        ' program.
        Select Case type
            Case 0
                start.Close()
                End
            Case 1
                RoadVer = True
                PipeVer = True
            Case 2
                LiteVer = True
            Case 3
                RoadVer = False
                PipeVer = False
            Case 4
                RoadVer = True
            Case 5
                PipeVer = True
            Case 6
                RoadVer = True
                PipeVer = True
        End Select
        Exit Function

' Errors jump here, and the error description is shown to the user.
Chekpluge:
        Err()
        MsgBox(Err().Description)
    End Function
End Module
