' Shows an about box whose images, icon and label colours depend on AppVerEnum, and fills the
' title and version labels from ew.Text and the assembly version. When DalmezaStyle is set, the
' form switches to a purchase-information layout instead. Clicking the e-mail or web-site label
' passes a mailto link or the label text to the shell, and double-clicking the version label
' reports the remaining subscription days.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmAbout
    Inherits System.Windows.Forms.Form

    Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Any error during load jumps to Err_Load, which just leaves, so the steps after the
        ' failing line are skipped silently.
        On Error GoTo Err_Load
        If AppVerEnum = enuCC Then
            Me.BackgroundImage = My.Resources.CC10About
            Picture1.BackgroundImage = My.Resources.CC10About
            Me.Icon = My.Resources.CC10
        Else
            ' On the non-enuCC branch, only Picture1 gets the about image, and the form's
            ' background is not tiled.
            Picture1.BackgroundImage = My.Resources.ZWCADAbout
            Me.Icon = My.Resources.zwcadcivil
            Me.BackgroundImageLayout = ImageLayout.None
            Label2.ForeColor = Color.White
            lbl_Title.ForeColor = Color.White
            lbl_Sub_Version.ForeColor = Color.White
            lbl_Web_site.ForeColor = Color.White
            lbl_E_mail.ForeColor = Color.White
            Label5.ForeColor = Color.White
            Label8.ForeColor = Color.White
        End If
        Dim iShift As Short
        ' InStr returns the 1-based position of the first dash, or 0 when there is none.
        iShift = InStr(1, ew.Text, "-") ' AlreVan 2013
        ' The title is the text before the dash, so "Name - x" gives "Name " with its trailing
        ' space. With no dash, Left gets -1 and raises an error, which ends the load through
        ' Err_Load.
        lbl_Title.Text = VB.Left(ew.Text, iShift - 1)
        ' The build number is read as a day count added to a fixed base, and the resulting date is
        ' shown as day, month and year digits after the major and minor numbers.
        lbl_Sub_Version.Text = "Version " & My.Application.Info.Version.Major.ToString & _
            "." & My.Application.Info.Version.Minor.ToString & _
            "." & Date.FromOADate(Val(My.Application.Info.Version.Build) + 36526).ToString("ddMMyyy")

        If DalmezaStyle Then
            ' Sizes and positions are given in twips and converted to pixels for the current
            ' screen.
            lbl_Title.Font = VB6.FontChangeBold(lbl_Title.Font, False)
            lbl_Title.Width = VB6.TwipsToPixelsX(14000)
            lbl_Title.Height = VB6.TwipsToPixelsY(2000)
            lbl_Title.Top = VB6.TwipsToPixelsY(4000)
            lbl_Title.Left = VB6.TwipsToPixelsX(600)
            lbl_Title.Text = "To recieve more information on how to purchase the " & AppVerName & "/PIPES" & vbCr & " or " & AppVerName & "/FULL PACKAGE please contact:" & vbCr & "sales@cadvendor.example" & vbCr & "US:     +1-555-010-0000" & vbCr & "Israel: +972-0-5550100, Ext. 0 or 8"
            lbl_Sub_Version.Left = VB6.TwipsToPixelsX(600)
            lbl_Sub_Version.Top = VB6.TwipsToPixelsY(3500)
            lbl_E_mail.Visible = False
            lbl_Web_site.Visible = False
            Label2.Visible = False
            Label5.Visible = False
            Label8.Visible = False
        End If
        Exit Sub
Err_Load:
    End Sub

    Private Sub lbl_Close_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbl_Close.Click
        Me.Close()
    End Sub

    Private Sub lbl_E_mail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbl_E_mail.Click
        Dim Hwnd As Integer, lpszOp As String
        Dim lpszFile As String, lpszParams As String
        Dim LpszDir As String
        Dim Ret As Integer
        Hwnd = 0&
        lpszOp = "Open"
        ' The label text becomes the mailto recipient, and a preset subject is added.
        lpszFile = "mailto:" & lbl_E_mail.Text & "?Subject=Trouble:"
        lpszParams = ""
        LpszDir = ""
        ' A window handle of 0 gives no owner window, and show command 1 opens the mail client's
        ' window normally.
        Ret = ShellExecute(Hwnd, lpszOp, lpszFile, lpszParams, LpszDir, 1)
    End Sub

    Private Sub lbl_Web_site_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbl_Web_site.Click
        Dim Hwnd As Integer, lpszOp As String
        Dim lpszParams As String
        Dim LpszDir As String
        Dim Ret As Integer
        Hwnd = 0&
        lpszOp = "Open"
        With lbl_Web_site
            lpszParams = ""
            LpszDir = "c:\"
            ' The label text itself is opened, so it must be something the shell can launch, such
            ' as a URL.
            Ret = ShellExecute(Hwnd, lpszOp, .Text, lpszParams, LpszDir, 1)
        End With
    End Sub

    Private Sub Picture1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint

    End Sub

    Private Sub lbl_Sub_Version_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Sub_Version.DoubleClick
        ' The day count comes from LicenseMainTrialActivation and is shown with AppVerName as the
        ' title.
        MsgBox("Software subscription expires in " & LicenseMainTrialActivation.mainTrialActivation.RemDays.ToString & " days", MsgBoxStyle.Information, AppVerName)
    End Sub

End Class
