Partial Class CuantificadorGDRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New(Globals.Factory)
        InitializeComponent()
    End Sub

    'NOTA: el Diseñador de componentes requiere el siguiente procedimiento
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TabCuantificador = Me.Factory.CreateRibbonTab
        Me.GrpCuantificadores = Me.Factory.CreateRibbonGroup
        Me.BtnLibre = Me.Factory.CreateRibbonButton
        Me.BtnInstalaciones = Me.Factory.CreateRibbonButton
        Me.BtnEstructura = Me.Factory.CreateRibbonButton
        Me.GrpCroquis = Me.Factory.CreateRibbonGroup
        Me.BtnCroquis = Me.Factory.CreateRibbonButton
        Me.BtnAcomodar = Me.Factory.CreateRibbonButton
        Me.GrpGenerador = Me.Factory.CreateRibbonGroup
        Me.BtnGenerador = Me.Factory.CreateRibbonButton
        Me.BtnResumen = Me.Factory.CreateRibbonButton
        Me.BtnPdf = Me.Factory.CreateRibbonButton
        Me.BtnCtrlAvance = Me.Factory.CreateRibbonButton
        Me.BtnTipoCine = Me.Factory.CreateRibbonButton
        Me.GrpHojas = Me.Factory.CreateRibbonGroup
        Me.BtnElimFilas = Me.Factory.CreateRibbonButton
        Me.BtnHojaVacia = Me.Factory.CreateRibbonButton
        Me.BtnNombrarHojas = Me.Factory.CreateRibbonButton
        Me.BtnZoom = Me.Factory.CreateRibbonButton
        Me.BtnColorHoja = Me.Factory.CreateRibbonButton
        '
        'TabCuantificador
        '
        Me.TabCuantificador.Groups.Add(Me.GrpCuantificadores)
        Me.TabCuantificador.Groups.Add(Me.GrpCroquis)
        Me.TabCuantificador.Groups.Add(Me.GrpGenerador)
        Me.TabCuantificador.Groups.Add(Me.GrpHojas)
        Me.TabCuantificador.Label = "Cuantificador GD"
        Me.TabCuantificador.Name = "TabCuantificador"
        '
        'GrpCuantificadores
        '
        Me.GrpCuantificadores.Items.Add(Me.BtnLibre)
        Me.GrpCuantificadores.Items.Add(Me.BtnInstalaciones)
        Me.GrpCuantificadores.Items.Add(Me.BtnEstructura)
        Me.GrpCuantificadores.Label = "Cuantificadores"
        Me.GrpCuantificadores.Name = "GrpCuantificadores"
        '
        'BtnLibre
        '
        Me.BtnLibre.Label = "Libre"
        Me.BtnLibre.Name = "BtnLibre"
        '
        'BtnInstalaciones
        '
        Me.BtnInstalaciones.Label = "Instalaciones eléctricas"
        Me.BtnInstalaciones.Name = "BtnInstalaciones"
        '
        'BtnEstructura
        '
        Me.BtnEstructura.Label = "Estructura metálica"
        Me.BtnEstructura.Name = "BtnEstructura"
        '
        'GrpCroquis
        '
        Me.GrpCroquis.Items.Add(Me.BtnCroquis)
        Me.GrpCroquis.Items.Add(Me.BtnAcomodar)
        Me.GrpCroquis.Label = "Croquis"
        Me.GrpCroquis.Name = "GrpCroquis"
        '
        'BtnCroquis
        '
        Me.BtnCroquis.Label = "Capturar croquis"
        Me.BtnCroquis.Name = "BtnCroquis"
        '
        'BtnAcomodar
        '
        Me.BtnAcomodar.Label = "Acomodar imágenes"
        Me.BtnAcomodar.Name = "BtnAcomodar"
        '
        'GrpGenerador
        '
        Me.GrpGenerador.Items.Add(Me.BtnGenerador)
        Me.GrpGenerador.Items.Add(Me.BtnResumen)
        Me.GrpGenerador.Items.Add(Me.BtnPdf)
        Me.GrpGenerador.Items.Add(Me.BtnCtrlAvance)
        Me.GrpGenerador.Items.Add(Me.BtnTipoCine)
        Me.GrpGenerador.Label = "Generador"
        Me.GrpGenerador.Name = "GrpGenerador"
        '
        'BtnGenerador
        '
        Me.BtnGenerador.Label = "Abrir generador"
        Me.BtnGenerador.Name = "BtnGenerador"
        '
        'BtnResumen
        '
        Me.BtnResumen.Label = "Crear resumen"
        Me.BtnResumen.Name = "BtnResumen"
        '
        'BtnPdf
        '
        Me.BtnPdf.Label = "Crear PDF por hoja"
        Me.BtnPdf.Name = "BtnPdf"
        '
        'BtnCtrlAvance
        '
        Me.BtnCtrlAvance.Label = "Control de avance"
        Me.BtnCtrlAvance.Name = "BtnCtrlAvance"
        '
        'BtnTipoCine
        '
        Me.BtnTipoCine.Label = "Tipo de cine"
        Me.BtnTipoCine.Name = "BtnTipoCine"
        '
        'GrpHojas
        '
        Me.GrpHojas.Items.Add(Me.BtnElimFilas)
        Me.GrpHojas.Items.Add(Me.BtnHojaVacia)
        Me.GrpHojas.Items.Add(Me.BtnNombrarHojas)
        Me.GrpHojas.Items.Add(Me.BtnZoom)
        Me.GrpHojas.Items.Add(Me.BtnColorHoja)
        Me.GrpHojas.Label = "Hojas"
        Me.GrpHojas.Name = "GrpHojas"
        '
        'BtnElimFilas
        '
        Me.BtnElimFilas.Label = "Eliminar filas vacías"
        Me.BtnElimFilas.Name = "BtnElimFilas"
        '
        'BtnHojaVacia
        '
        Me.BtnHojaVacia.Label = "¿Hoja vacía?"
        Me.BtnHojaVacia.Name = "BtnHojaVacia"
        '
        'BtnNombrarHojas
        '
        Me.BtnNombrarHojas.Label = "Nombrar hojas"
        Me.BtnNombrarHojas.Name = "BtnNombrarHojas"
        '
        'BtnZoom
        '
        Me.BtnZoom.Label = "Zoom de hojas"
        Me.BtnZoom.Name = "BtnZoom"
        '
        'BtnColorHoja
        '
        Me.BtnColorHoja.Label = "Color de hoja"
        Me.BtnColorHoja.Name = "BtnColorHoja"
        '
        'CuantificadorGDRibbon
        '
        Me.Tabs.Add(Me.TabCuantificador)
    End Sub

    Friend WithEvents TabCuantificador As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents GrpCuantificadores As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents BtnLibre As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnInstalaciones As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnEstructura As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents GrpCroquis As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents BtnCroquis As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnAcomodar As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents GrpGenerador As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents BtnGenerador As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnResumen As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnPdf As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCtrlAvance As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnTipoCine As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents GrpHojas As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents BtnElimFilas As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnHojaVacia As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnNombrarHojas As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnZoom As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnColorHoja As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
