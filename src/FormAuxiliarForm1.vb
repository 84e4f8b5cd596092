''' <summary>
''' Fills two drop-down lists with fixed text choices, one entry in the first and a set of
''' construction and installation categories in the second, and offers a button that dismisses the
''' window. The lists are filled only by the load handler, and the close button reads neither of
''' them.
''' </summary>
Public Class FormAuxiliarForm1

    ''' <summary>
    ''' Runs when the form loads, and Items.Add appends, so entries appear in the order written
    ''' unless the combo box sorts its items.
    ''' </summary>
    Private Sub FormAuxiliarForm1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The first list gets a single entry, so it offers only one choice.
        ComboBox1.Items.Add("TRADICIONAL")
        ' Each category name becomes one selectable item whose text is exactly the string given.
        ComboBox2.Items.Add("DEMOLICIONES")
        ComboBox2.Items.Add("OBRA CIVIL CIMENTACION")
        ComboBox2.Items.Add("OBRA CIVIL PLATAFORMA")
        ComboBox2.Items.Add("OBRA CIVIL TRATAMIENTO DE SUELO")
        ComboBox2.Items.Add("OBRA CIVIL SUPERESTRUCTURA")
        ComboBox2.Items.Add("CUBIERTA")
        ComboBox2.Items.Add("ESTRUCTURA METALICA")
        ComboBox2.Items.Add("TABLAROCA MUROS EXTERIORES")
        ComboBox2.Items.Add("TABLAROCA  MUROS INTERIORES")
        ComboBox2.Items.Add("ACABADOS Y RECUBRIMIENTOS")
        ComboBox2.Items.Add("ELEVADORES, ESCALERAS Y MONTACARGAS")
        ComboBox2.Items.Add("INSTALACION HIDROSANITARIA Y SISTEMA DE PURIFICACIÓN")
        ComboBox2.Items.Add("INSTALACIÓN RED CONTRA INCENDIO")
        ComboBox2.Items.Add("INSTALACIÓN ELÉCTRICA RED")
        ComboBox2.Items.Add("INSTALACIÓN ELÉCTRICA EQUIPOS")
        ComboBox2.Items.Add("INSTALACIÓN ELÉCTRICA LUMINARIAS")
        ComboBox2.Items.Add("INSTALACIÓN PROYECCIÓN Y SONIDO")
        ComboBox2.Items.Add("VOZ Y DATOS")
        ComboBox2.Items.Add("CORREO NEUMATICO")
        ComboBox2.Items.Add("CCTV")
        ComboBox2.Items.Add("DETECCIÓN DE HUMOS")
        ComboBox2.Items.Add("AUTOMATIZACION DE AIRE ACONDICIONADO")
        ComboBox2.Items.Add("COMANDAS")
        ComboBox2.Items.Add("DIRECCIONADOR")
        ComboBox2.Items.Add("ALARMA SISMICA")
        ComboBox2.Items.Add("INSTALACIÓN DE AIRE ACONDICIONADO RED")
        ComboBox2.Items.Add("INSTALACIÓN DE AIRE ACONDICIONADO EQUIPOS")
        ComboBox2.Items.Add("INSTALACIÓN DE AIRE ACONDICIONADO ACCESORIOS")
        ComboBox2.Items.Add("CANCELERIA Y VIDRIOS")
        ComboBox2.Items.Add("CARPINTERÍA")
        ComboBox2.Items.Add("HERRERÍA")
        ComboBox2.Items.Add("EQUIPO Y MOBILIARIO")
        ComboBox2.Items.Add("ANUNCIOS Y SEÑALIZACIÓN TRADICIONAL")
        ComboBox2.Items.Add("ANUNCIOS Y SEÑALIZACIÓN VIP")
        ComboBox2.Items.Add("ANUNCIOS Y SEÑALIZACIÓN MI CINE")
        ComboBox2.Items.Add("ANUNCIOS Y SEÑALIZACIÓN PROTECCION CIVIL")
        ComboBox2.Items.Add("OBRAS EXTERIORES")
        ComboBox2.Items.Add("MANTENIMIENTO")
    End Sub

    ''' <summary>
    ''' A form opened with ShowDialog is hidden rather than disposed on Close and reports Cancel as
    ''' its result.
    ''' </summary>
    Private Sub CommandButton1_Click(sender As Object, e As EventArgs) Handles CommandButton1.Click
        Me.Close()
    End Sub

End Class
