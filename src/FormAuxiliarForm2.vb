' Lets the user pick a pipe key for one of three catalogues and sends the code paired with it in
' the workbook to formIER. On load, the "P_SEL" value on the "listas" sheet picks the catalogue
' and the named range that fills the combo box. When Enter is pressed, EnviarDatosIE looks the
' chosen key up in the matching "Listas" column and copies the cell to its right into
' formIER.txtCedulaCodigo. Both routines bracket their workbook access with OptimizeCode and
' DeOptimizeCode, calling DeOptimizeCode on the error path as well.
Imports Microsoft.Office.Interop

Public Class FormAuxiliarForm2
    Private Sub FormAuxiliarForm2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.CenterToScreen()
            Me.FormBorderStyle = FormBorderStyle.Fixed3D
            OptimizeCode()
            Dim A As String
            With excelApp.ActiveWorkbook
                With .ActiveSheet
                End With
                ' The same selection value is read again in EnviarDatosIE, so the catalogue shown
                ' here and the column searched there stay in step.
                A = .Sheets("listas").Range("P_SEL").Value
            End With
            ' Each case pairs a window title with the named range that fills the list. A value
            ' matching no case leaves the list empty and the title unchanged.
            Select Case A
                Case "D50"   'UNIFORMAT
                    Me.Text = "Tuberia UNIFORMAT"
                    PopulateComboBoxFromRange("CC", ComboBox1)
                Case 101010201  'GS
                    Me.Text = "Tuberia GS"
                    PopulateComboBoxFromRange("CCS", ComboBox1)
                Case 122  'NDT
                    Me.Text = "Tuberia NDT"
                    PopulateComboBoxFromRange("CCN", ComboBox1)
            End Select
            ' DropDown style accepts free text as well as list items, and EnviarDatosIE handles
            ' both.
            ComboBox1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            ComboBox1.AutoCompleteSource = AutoCompleteSource.ListItems
            ComboBox1.DropDownStyle = ComboBoxStyle.DropDown
            DeOptimizeCode()
        Catch ex As Exception
            ' Runs on the error path too, so the OptimizeCode call above is always paired.
            DeOptimizeCode()
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show($"Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without sending anything to formIER.
    ''' </summary>
    Private Sub CommandButton1_Click(sender As Object, e As EventArgs) Handles CommandButton1.Click
        Me.Close()
    End Sub

    Private Sub CommandButton2_Click(sender As Object, e As EventArgs) Handles CommandButton2.Click

    End Sub

    Sub EnviarDatosIE()
        Dim X_Item As String = ComboBox1.Text
        Try
            OptimizeCode()
            Dim X_sheet As String
            Dim X_Sel As String
            Dim X_Find As Object = Nothing
            With excelApp.ActiveWorkbook
                With .ActiveSheet
                    ' The active sheet's name is kept so it can be reactivated after "listas" is
                    ' shown and activated below.
                    X_sheet = .Name
                End With
                ' The list item equal to the text, in any case, gives the key searched; text that
                ' is no item is searched as typed.
                For Each item In ComboBox1.Items
                    If item.ToLower() = ComboBox1.Text.ToLower() Then
                        X_Item = item.ToString
                    End If
                Next
                X_Sel = .Sheets("listas").Range("P_Sel").Value
                ' Each catalogue has its own key column: AD2:AD82, AO2:AO52 or BA2:BA54.
                Select Case X_Sel
                    Case "D50"
                        With .Sheets("Listas").Range("AD2:AD82")
                            ' xlWhole needs the key to fill the whole cell, so a partial key finds
                            ' nothing.
                            X_Find = .Find(X_Item, LookIn:=Excel.XlFindLookIn.xlValues, Lookat:=Excel.XlLookAt.xlWhole)
                        End With
                    Case 101010201
                        With .Sheets("Listas").Range("AO2:AO52")
                            X_Find = .Find(X_Item, LookIn:=Excel.XlFindLookIn.xlValues, Lookat:=Excel.XlLookAt.xlWhole)
                        End With
                    Case 122
                        With .Sheets("Listas").Range("BA2:BA54")
                            X_Find = .Find(X_Item, LookIn:=Excel.XlFindLookIn.xlValues, Lookat:=Excel.XlLookAt.xlWhole)
                        End With
                End Select
                If Not X_Find Is Nothing Then
                    Dim cellAddress As String = X_Find.Address
                    ' Excel cannot activate a hidden sheet, so it is shown first and hidden again
                    ' once the code is read.
                    .Sheets("listas").Visible = True
                    .Sheets("listas").Activate
                    ' Reads the displayed text one column right of the match. For example, a key
                    ' found at AD10 gives the address "$AD$10", and the code is read from AE10.
                    formIER.txtCedulaCodigo.Text = .Sheets("listas").Range(cellAddress).Offset(0, 1).Text
                    .Sheets("Listas").Visible = False
                    .Sheets(X_sheet).Activate
                    Me.Close()
                End If
                If X_Find Is Nothing Then
                    ' The form stays open on a miss, and the combo box gets focus back below so
                    ' the user can retry.
                    MsgBox("La clave del ducto no existe en la lista", vbCritical + vbOKOnly, "Grupo CYBETRA")
                End If
            End With
            ComboBox1.Select()
            DeOptimizeCode()
        Catch ex As Exception
            DeOptimizeCode()
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show($"Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ComboBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBox1.KeyDown
        Try
            ' Only Enter triggers the lookup. EnviarDatosIE also catches its own errors.
            If e.KeyCode = Keys.Enter Then EnviarDatosIE()
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show($"Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
    End Sub
End Class
