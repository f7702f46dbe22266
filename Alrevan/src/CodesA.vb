Option Strict Off
Option Explicit On

''' <summary>
''' Point codes of the label set (AppPath\Codes\set\set.set): for each code the block its points
''' are drawn with, the layer, the block's file and the colour. Save writes the set and reloads it.
''' </summary>
Friend Class CodesA

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub CodesA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        loadmyblock()
        CodesList.Items.Clear()
        If myblock Is Nothing Then Exit Sub
        For i As Integer = 0 To Math.Min(Myblockcount, UBound(myblock))
            With myblock(i)
                If Trim(.Code & "") = "" Then Continue For
                CodesList.Items.Add(New ListViewItem({Trim(.Code), Trim(.block & ""), Trim(.Layer & ""), Trim(.FileN & ""), CStr(.color)}))
            End With
        Next
    End Sub

    Private Sub CodesList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CodesList.SelectedIndexChanged
        If CodesList.SelectedItems.Count = 0 Then Exit Sub
        With CodesList.SelectedItems(0)
            Code.Text = .Text : Block.Text = .SubItems(1).Text : Layer.Text = .SubItems(2).Text : FileN.Text = .SubItems(3).Text : Color.Text = .SubItems(4).Text
        End With
    End Sub

    ''' <summary>Adds the code, or changes it when the list already has it.</summary>
    Private Sub SetCode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetCode.Click
        If Trim(Code.Text) = "" Then Exit Sub
        Dim row As New ListViewItem({Trim(Code.Text), Trim(Block.Text), Trim(Layer.Text), Trim(FileN.Text), CStr(CShort(Val(Color.Text)))})
        For Each it As ListViewItem In CodesList.Items
            If it.Text = row.Text Then CodesList.Items(it.Index) = row : Exit Sub
        Next
        CodesList.Items.Add(row)
    End Sub

    Private Sub EraseCode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EraseCode.Click
        If CodesList.SelectedItems.Count > 0 Then CodesList.Items.Remove(CodesList.SelectedItems(0))
    End Sub

    ''' <summary>Writes the codes as 96-byte records of the label set's .set file, then reloads and sorts them.</summary>
    Private Sub Save_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Save.Click
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Dim setName As String = Trim(Replace(p.labelset & "", Chr(0), ""))
        If setName = "" Then setName = "Default"
        Dim folder As String = AppPath & "\Codes\" & setName
        Try
            If Dir(folder, FileAttribute.Directory) = "" Then MkDir(folder)
            If Dir(folder & "\" & setName & ".set") <> "" Then Kill(folder & "\" & setName & ".set")
            Dim f As Integer = FreeFile()
            FileOpen(f, folder & "\" & setName & ".set", OpenMode.Random, , , 96)
            For Each it As ListViewItem In CodesList.Items
                Dim rec As BlockType
                rec.Code = it.Text : rec.block = it.SubItems(1).Text : rec.Layer = it.SubItems(2).Text
                rec.FileN = it.SubItems(3).Text : rec.color = CShort(Val(it.SubItems(4).Text))
                FilePut(f, rec, it.Index + 1)
            Next
            FileClose(f)
            loadmyblock()
            sortmyblock()
            cil(LayersName("Topopointssymbols")) = True
            cil(LayersName("Designpointssymbols")) = True
        Catch ex As Exception
            FileClose()
            Logger.LogError("CodesA Save: " & ex.Message)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close_Pane()
        Close()
    End Sub

End Class
