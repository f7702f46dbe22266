' Fills a combo box with CAD product labels and converts between the chosen label and the integer
' code held in Launch. InitDialog rebuilds two code-to-label dictionaries, lists their labels and
' preselects the label that matches the current Launch. StepNext and StepBack do the reverse
' lookup from the combo text. Only InitDialog fills the dictionaries, so it must run before either
' step method; otherwise their loops match nothing and Launch ends up as 3018.
Imports System.Windows.Forms

Public Class Wizard02

    ''' <summary>
    ''' Keys are numeric strings that become Launch codes through CInt; values are the labels shown
    ''' in the combo box and compared with its text.
    ''' </summary>
    Dim autocadVersionDictionary As New Dictionary(Of String, String)()
    Dim zwcadDVersionDictionary As New Dictionary(Of String, String)()
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub


    Public Sub InitDialog()

        Try
            ' Clearing first lets InitDialog run again without duplicate list items and without
            ' Add throwing on duplicate keys.
            comboBoxAcadMethod.Items.Clear()
            autocadVersionDictionary.Clear()
            zwcadDVersionDictionary.Clear()

            autocadVersionDictionary.Add("2024", "AutoCAD 2024")
            autocadVersionDictionary.Add("2023", "AutoCAD 2023")
            autocadVersionDictionary.Add("2022", "AutoCAD 2022")
            autocadVersionDictionary.Add("2021", "AutoCAD 2021")
            autocadVersionDictionary.Add("2020", "AutoCAD 2020")
            autocadVersionDictionary.Add("2019", "AutoCAD 2019")
            autocadVersionDictionary.Add("2018", "AutoCAD 2018")
            autocadVersionDictionary.Add("2017", "AutoCAD 2017")

            zwcadDVersionDictionary.Add("4024", "ZWCAD 2024")
            zwcadDVersionDictionary.Add("4023", "ZWCAD 2023")
            zwcadDVersionDictionary.Add("4022", "ZWCAD 2022")
            zwcadDVersionDictionary.Add("4021", "ZWCAD 2021")
            zwcadDVersionDictionary.Add("4020", "ZWCAD 2020")

            ' Only this branch adds items to the list; the other branch just tries to select a
            ' ZWCAD label.
            If AlreVanVersion Then

                For Each keyValuePair In autocadVersionDictionary
                    comboBoxAcadMethod.Items.Add(keyValuePair.Value)
                Next

                comboBoxAcadMethod.Items.Add("BricsCAD V20")


                For Each keyValuePair In zwcadDVersionDictionary
                    comboBoxAcadMethod.Items.Add(keyValuePair.Value)
                Next


                ' For example, Launch 2019 selects "AutoCAD 2019", Launch 4021 selects "ZWCAD
                ' 2021", and an unknown code such as 5 reaches the AutoCAD 2022 default below.
                If autocadVersionDictionary.ContainsKey(Launch.ToString) Then
                    comboBoxAcadMethod.SelectedItem = (autocadVersionDictionary.Item(Launch.ToString))
                ElseIf zwcadDVersionDictionary.ContainsKey(Launch.ToString) Then
                    comboBoxAcadMethod.SelectedItem = (zwcadDVersionDictionary.Item(Launch.ToString))

                Else
                    ' 3018 is the code for the BricsCAD entry, the same value the step methods
                    ' store when no dictionary label matches.
                    If Launch = 3018 Then
                        comboBoxAcadMethod.SelectedItem = ("BricsCAD V20")
                    Else
                        comboBoxAcadMethod.SelectedItem = (autocadVersionDictionary.Item("2022"))
                    End If

                End If
            Else

                If zwcadDVersionDictionary.ContainsKey(Launch.ToString) Then
                    comboBoxAcadMethod.SelectedItem = (zwcadDVersionDictionary.Item(Launch.ToString))
                End If

            End If

        Catch ex As Exception

            ' If building or selecting throws, the first list entry is selected instead.
            comboBoxAcadMethod.SelectedIndex = 0
        End Try


    End Sub

    Public Sub StepNext()

        Try
            ' Nothing serves as a not-found marker that the checks below test after each search.
            Launch = Nothing

            ' AutoCAD labels are searched before ZWCAD labels, and the first match stops the loop.
            ' For example, the text "ZWCAD 2022" misses here and yields 4022 in the second loop.
            For Each keyValuePair In autocadVersionDictionary
                ' Access the Key and Value properties of the KeyValuePair object
                Dim key As String = keyValuePair.Key
                Dim value As String = keyValuePair.Value

                If comboBoxAcadMethod.Text = value Then

                    Launch = CInt(key)
                    Exit For
                End If
            Next

            If Launch = Nothing Then
                For Each keyValuePair In zwcadDVersionDictionary
                    ' Access the Key and Value properties of the KeyValuePair object
                    Dim key As String = keyValuePair.Key
                    Dim value As String = keyValuePair.Value

                    If comboBoxAcadMethod.Text = value Then

                        Launch = CInt(key)
                        Exit For
                    End If
                Next
            End If

            If Launch = Nothing Then
                ' Any text in neither dictionary, including "BricsCAD V20", is stored as 3018.
                Launch = 3018
            End If
        Catch ex As Exception
            ' If a conversion or lookup throws, Launch falls back to 2022, the AutoCAD 2022 code.
            Launch = 2022
        End Try

    End Sub


    ''' <summary>
    ''' Uses the same lookup as StepNext, so moving back also stores the code for the current combo
    ''' selection.
    ''' </summary>
    Public Sub StepBack()

        Try
            Launch = Nothing

            For Each keyValuePair In autocadVersionDictionary
                ' Access the Key and Value properties of the KeyValuePair object
                Dim key As String = keyValuePair.Key
                Dim value As String = keyValuePair.Value

                If comboBoxAcadMethod.Text = value Then

                    Launch = CInt(key)
                    Exit For
                End If
            Next

            If Launch = Nothing Then
                For Each keyValuePair In zwcadDVersionDictionary
                    ' Access the Key and Value properties of the KeyValuePair object
                    Dim key As String = keyValuePair.Key
                    Dim value As String = keyValuePair.Value

                    If comboBoxAcadMethod.Text = value Then

                        Launch = CInt(key)
                        Exit For
                    End If
                Next
            End If

            If Launch = Nothing Then
                Launch = 3018
            End If
        Catch ex As Exception
            Launch = 2022
        End Try

    End Sub


End Class
