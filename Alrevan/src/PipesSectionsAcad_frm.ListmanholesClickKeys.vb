Imports SDFGrid
Partial Friend Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form
    'Variable que se usara para saber cuando se activo el control de malla
    'Variable que guarda la fila seleccionada de la malla para hacer los calculos
    ' Flag that indicates type of pipe
    ' 0 = Liquid
    ' 1 = Drainage

    ' Flag to indicate that any cell values has changed in table

    ' Variables used to control previus value for the cell selected

    ''' <summary>
    ''' Saves the value a cell in columns 4 to 7 held before it is edited. This only happens when
    ''' the parameters allow keeping values: drainage pipes (CurPipeType = 1) need KeepDrainage, and
    ''' liquid pipes (0) need Keep.
    ''' </summary>
    Private Sub listmanholes_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listmanholes.ClickEvent

        Dim params As GeneralParameters.Parameters

        ' Set before the error handler, so a click marks the grid as used even if reading fails.
        locate = True

        ' Any error, such as cell text that ToSingle cannot read, ends the handler silently.
        ' cellselect may already hold the new row while cellSelectedValue still has the earlier
        ' value.
        On Error GoTo err_listmanholes_ClickEvent

        ' Inicializar Parameters
        Call GlobalParams.generalParam.readparameters(params)

        ' Solo cuando se puede editar o el valor de la tabla CON SEGMENTOS
        If (CurPipeType = 1 And params.KeepDrainage = True) Or _
            ((CurPipeType = 0 And params.Keep = True)) Then

            If listmanholes.col = 4 Then
                cellselect = listmanholes.RowSel
                cellSelectedValue = listmanholes.TextMatrix(cellselect, 4).ToSingle()
            End If
            If listmanholes.col = 5 Then
                cellselect = listmanholes.RowSel
                cellSelectedValue = listmanholes.TextMatrix(cellselect, 5).ToSingle()
            End If
            If listmanholes.col = 6 Then
                cellselect = listmanholes.RowSel
                cellSelectedValue = listmanholes.TextMatrix(cellselect, 6).ToSingle()
            End If
            If listmanholes.col = 7 Then
                cellselect = listmanholes.RowSel
                cellSelectedValue = listmanholes.TextMatrix(cellselect, 7).ToSingle()
            End If
        End If
err_listmanholes_ClickEvent:
    End Sub

    Private Sub listmanholes_KeyPressEvent(ByVal sender As System.Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles listmanholes.KeyPressEvent

        Dim DataMAT As pipeAir.MaterialData

        Dim MatCount As Short
        Dim msgs As New List(Of String)

        ' Exceptions from grid or material calls are swallowed, so a failed Enter leaves the grid
        ' as it was at the point of failure.
        Try

            ' Set on every key press, not only Enter, so any typing counts as a change.
            FlagVerChanged = True

            Select Case e.KeyAscii
                ' Key code 13 is Enter. All other keys get no further handling here.
                Case 13
                    ' presiono enter
                    ' Segun la posicion hay que
                    ' realizar distintas acciones
                    If listmanholes.col = 0 Then
                        ' Si es la primera columna
                        ' hay que ver si es la primera fila
                        ' o la ultima o una entremedio
                        If listmanholes.row = listmanholes.Rows - 2 Then
                            ' Es la ultima
                            ' Hay que agregar otra linea
                            listmanholes.AddItem("", 0)
                            ' Puntero a la primera columna
                            listmanholes.row = listmanholes.row + 1
                            Exit Sub

                        Else
                            ' No es la ultima
                            ' Primero hay que llenar la tabla
                            ' agregando una linea
                            listmanholes.AddItem("", listmanholes.row)

                            ' Agregamos el comboBox
                            Call pipeAir.GetDataMaterials( _
                            pipes.pipesdb, _
                            DataMAT, _
                            MatCount, _
                            1 _
                            )

                            ' The list is rebuilt each time, so materials never repeat. If
                            ' MatCount is 0, the combo gets an empty list.
                            msgs.Clear()

                            ' Set the combo for this collumn
                            listmanholes.SetComboList( _
                            12, _
                            listmanholes.Rows - 1, _
                            True _
                            )

                            ' Fill the combo with values
                            For I As Integer = 1 To MatCount
                                msgs.Add(DataMAT.materialName(I))
                            Next I

                            ' Add to the combobox
                            Call listmanholes.ComboAddItem( _
                            12, _
                            msgs _
                            )

                            Exit Sub

                        End If

                    Else
                        ' No es la primera columna
                        ' hay que ver si es la ultima
                        ' celda o alguna del medio
                        If listmanholes.col < 10 Then
                            ' Es un celda entremedio
                            ' Hay que mover el puntero a la derecha
                            ' y salir
                            listmanholes.col = listmanholes.col + 1
                            ' Columns 1 to 9 move one cell right. Column 10 or higher wraps to
                            ' column 1 of the next row.
                            Exit Sub

                        Else
                            ' Es la ultima celda
                            ' Solo hay que mover el puntero
                            ' al principio de la siguiente fila
                            ' a menos que sea la ultima-1

                            If listmanholes.row + 1 < listmanholes.Rows Then
                                ' Se movio a la nueva fila
                                listmanholes.col = 1
                                ' On the last row the cursor stays put, since there is no row
                                ' below.
                                listmanholes.row = listmanholes.row + 1
                            End If

                            Exit Sub

                        End If

                    End If

            End Select

        Catch ex As Exception

        End Try

    End Sub

End Class
