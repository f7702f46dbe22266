<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class OptionsGeneral
    Inherits System.Windows.Forms.Form

    Friend FrameGeneral As FlowLayoutPanel
    Friend ScalesFrameMaker, StepsFrameMaker As ComboBox
    Friend WithEvents FramePageCombo As ComboBox
    Friend optleft, optright, optNologo, optFramesMakerSinglePage, optFramesMakerMultiplePages As RadioButton
    Friend txtArrowBlock, txtTableBlock, txtPageWidth, txtPageHeigh As TextBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        ScalesFrameMaker = OptScales()
        StepsFrameMaker = OptCmb("5", "10", "20", "25", "50", "100", "200", "250", "500", "1000")
        optleft = OptRadio("Logo on the left")
        optright = OptRadio("Logo on the right")
        optNologo = OptRadio("No logo")
        optFramesMakerSinglePage = OptRadio("Single page")
        optFramesMakerMultiplePages = OptRadio("Multiple pages")
        txtArrowBlock = OptTxt()
        txtTableBlock = OptTxt()
        FramePageCombo = OptCmb("A4", "A3", "A2", "A1", "A0", "Letter", "Other...")
        txtPageWidth = OptTxt()
        txtPageHeigh = OptTxt()
        FrameGeneral = OptFrame(OptGroup("Frames maker", OptRow("Scale:", ScalesFrameMaker), OptRow("Grid steps:", StepsFrameMaker)),
            OptGroup("", optleft, optright, optNologo), OptGroup("", optFramesMakerSinglePage, optFramesMakerMultiplePages),
            OptRow("North arrow block:", txtArrowBlock), OptRow("Table block:", txtTableBlock),
            OptRow("Page:", FramePageCombo), OptRow("Width:", txtPageWidth), OptRow("Height:", txtPageHeigh))
        Controls.Add(FrameGeneral)
        Name = "OptionsGeneral"
    End Sub
End Class
