''' <summary>
''' Building blocks of the Options dialog's pages (OptionsTopo, OptionsDesign ...). Each page is a
''' form whose frames the dialog moves into its tab control, so a frame is a plain flow of
''' captioned controls, and option buttons that belong together sit in one group box.
''' </summary>
Module OptionsPages

    ''' <summary>A frame: its controls run top to bottom and wrap into further columns.</summary>
    Friend Function OptFrame(ByVal ParamArray items() As Control) As FlowLayoutPanel
        Dim f As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoScroll = True, .Size = New Size(1040, 540)}
        f.Controls.AddRange(items)
        Return f
    End Function

    ''' <summary>A captioned box. Option buttons in one box form one choice.</summary>
    Friend Function OptGroup(ByVal caption As String, ByVal ParamArray items() As Control) As FlowLayoutPanel
        Dim g As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoSize = True, .BorderStyle = BorderStyle.FixedSingle}
        If caption <> "" Then g.Controls.Add(OptLbl(caption))
        g.Controls.AddRange(items)
        Return g
    End Function

    ''' <summary>A caption and its control on one line.</summary>
    Friend Function OptRow(ByVal caption As Object, ByVal ParamArray items() As Control) As FlowLayoutPanel
        Dim r As New FlowLayoutPanel With {.WrapContents = False, .AutoSize = True}
        r.Controls.Add(If(TypeOf caption Is Control, caption, OptLbl(caption)))
        r.Controls.AddRange(items)
        Return r
    End Function

    Friend Function OptLbl(ByVal text As String) As Label
        Return New Label With {.Text = text, .AutoSize = True}
    End Function

    Friend Function OptChk(ByVal text As String) As CheckBox
        Return New CheckBox With {.Text = text, .AutoSize = True}
    End Function

    Friend Function OptRadio(ByVal text As String) As RadioButton
        Return New RadioButton With {.Text = text, .AutoSize = True}
    End Function

    Friend Function OptTxt() As TextBox
        Return New TextBox With {.Width = 90}
    End Function

    Friend Function OptCmb(ByVal ParamArray items() As Object) As ComboBox
        Dim c As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        c.Items.AddRange(items)
        Return c
    End Function

    ''' <summary>
    ''' A choice of scales. Entry n is scale index n of the layers (layersScaleIndex), whose text
    ''' height is Scale_Gl(n); entry 0 is no scale.
    ''' </summary>
    Friend Function OptScales() As ComboBox
        Dim c As ComboBox = OptCmb("0")
        FillScalesArray()
        For i As Short = 1 To UBound(Scale_Gl_Val)
            c.Items.Add(CStr(Scale_Gl_Val(i)))
        Next
        Return c
    End Function

    ''' <summary>Option buttons kept by number, as a VB6 control array kept them.</summary>
    Friend Function OptArray(ByVal first As Short, ByVal ParamArray captions() As String) As Dictionary(Of Short, RadioButton)
        Dim a As New Dictionary(Of Short, RadioButton)
        For i As Short = 0 To captions.Length - 1
            a.Add(first + i, OptRadio(captions(i)))
        Next
        Return a
    End Function

    Friend Function OptChkArray(ByVal first As Short, ByVal ParamArray captions() As String) As Dictionary(Of Short, CheckBox)
        Dim a As New Dictionary(Of Short, CheckBox)
        For i As Short = 0 To captions.Length - 1
            a.Add(first + i, OptChk(captions(i)))
        Next
        Return a
    End Function

    ''' <summary>The controls of a control array in their order, to place them in a group.</summary>
    Friend Function OptArrayItems(Of T As Control)(ByVal a As Dictionary(Of Short, T)) As Control()
        Return a.Values.Cast(Of Control).ToArray()
    End Function
End Module
