Imports Microsoft.Office.Tools.Ribbon

''' <summary>
''' Holds the add-in's ribbon. On load it reads the connection string, then enables or disables the
''' tab's buttons according to the license check. Each button then runs one routine or shows a form.
''' The three quantifier forms sit in shared fields, so a click reuses the open instance and makes a
''' new one only when none exists or the last one was closed. MetalicStructureModule reads
''' myFormEstructuraMetalica to reach its form.
''' </summary>
Public Class CuantificadorGDRibbon
    Public Shared myFormLibre As FormLibre
    Public Shared myFormInstalacionElectrica As FormInstalacionesElectricas
    Public Shared myFormEstructuraMetalica As FormEstructuraMetalica

    ''' <summary>
    ''' Los botones sólo quedan habilitados cuando la verificación de la licencia tiene éxito.
    ''' </summary>
    Private Sub CuantificadorGDRibbon_Load(ByVal sender As System.Object, ByVal e As RibbonUIEventArgs) Handles MyBase.Load
        LoadConnStr()
        ' The check's result is read through its "success" entry and converted with CBool, so a
        ' failed check leaves the buttons in every group disabled.
        Dim habilitado As Boolean = CBool(LicenseVerificationProcess()("success"))
        For Each grupo As RibbonGroup In TabCuantificador.Groups
            For Each boton As RibbonButton In grupo.Items
                boton.Enabled = habilitado
            Next
        Next
    End Sub

    Private Sub BtnLibre_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnLibre.Click
        ' Closing a form disposes it, and showing a disposed form raises, so IsDisposed forces a
        ' fresh instance.
        If myFormLibre Is Nothing OrElse myFormLibre.IsDisposed Then myFormLibre = New FormLibre()
        myFormLibre.Show()
    End Sub

    Private Sub BtnInstalaciones_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnInstalaciones.Click
        If myFormInstalacionElectrica Is Nothing OrElse myFormInstalacionElectrica.IsDisposed Then myFormInstalacionElectrica = New FormInstalacionesElectricas()
        myFormInstalacionElectrica.Show()
    End Sub

    Private Sub BtnEstructura_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnEstructura.Click
        ' A new form fills its sheet lists in its Load; one hidden by Ocultar, which empties them, is filled here.
        If myFormEstructuraMetalica Is Nothing OrElse myFormEstructuraMetalica.IsDisposed Then
            myFormEstructuraMetalica = New FormEstructuraMetalica()
        ElseIf Not myFormEstructuraMetalica.Visible Then
            MetalicStructureModule.LoadWorksheetLists()
        End If
        myFormEstructuraMetalica.Show()
    End Sub

    Private Sub BtnCroquis_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnCroquis.Click
        Capturar_Croquis()
    End Sub

    Private Sub BtnAcomodar_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnAcomodar.Click
        re_acomodaImagen()
    End Sub

    Private Sub BtnGenerador_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnGenerador.Click
        AbrirGenerador()
    End Sub

    Private Sub BtnResumen_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnResumen.Click
        CrearRes()
    End Sub

    Private Sub BtnPdf_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnPdf.Click
        CreaPDFhojas2()
    End Sub

    Private Sub BtnCtrlAvance_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnCtrlAvance.Click
        CargarCtrlAvg()
    End Sub

    Private Sub BtnTipoCine_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnTipoCine.Click
        ' Unlike the three forms above, this one is made anew on every click and is not kept, so
        ' several copies can be open at once.
        Dim tipoCine As New FormAuxiliarForm1()
        tipoCine.Show()
    End Sub

    Private Sub BtnElimFilas_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnElimFilas.Click
        ElimFilaV()
    End Sub

    Private Sub BtnHojaVacia_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnHojaVacia.Click
        CheckSheetEmpty()
    End Sub

    Private Sub BtnNombrarHojas_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnNombrarHojas.Click
        NombreHojaFG()
    End Sub

    Private Sub BtnZoom_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnZoom.Click
        HojaZoom()
    End Sub

    ''' <summary>
    ''' Excel guarda el color como RGB: rojo + verde × 256 + azul × 65536.
    ''' </summary>
    Private Sub BtnColorHoja_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnColorHoja.Click
        Dim colorDialog As New ColorDialog()
        ' Cancelling the dialog leaves the sheet's color unchanged.
        If colorDialog.ShowDialog() = DialogResult.OK Then
            ' Example: pure red (255, 0, 0) gives 255, and pure blue (0, 0, 255) gives 255 × 65536
            ' = 16711680.
            CambiarColorHoja(RGB(colorDialog.Color.R, colorDialog.Color.G, colorDialog.Color.B))
        End If
    End Sub
End Class
