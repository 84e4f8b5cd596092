' Captures the foreground window of a running AutoCAD session as a bitmap, pastes it into the
' active Excel sheet, and then shrinks and places the pictures on that sheet.
' CapturarVentanaAutoCAD brings the drawing window to the front, reads its screen rectangle
' through the user32 imports, and copies those pixels to the clipboard. It pastes the image and
' calls InsertaImagen. InsertaImagen scales each picture to a band starting at N19 and walks a
' grid of ten stacked blocks of 62 rows. For each candidate top-left corner it asks
' AcomodarCaptura whether the picture fits. Placed pictures are renamed GD, so later runs skip
' them.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Module ScreenshotModule

    ''' <summary>
    ''' Returns the handle of the window that has focus; it is read right after AppActivate to get
    ''' the drawing window.
    ''' </summary>
    <DllImport("user32.dll")>
    Public Function GetForegroundWindow() As IntPtr

    End Function

    ''' <summary>
    ''' Fills rect with the window's outer bounds in screen pixels; a False result leads to the "No
    ''' se pudo capturar" message.
    ''' </summary>
    <DllImport("user32.dll")>
    Public Function GetWindowRect(hWnd As IntPtr, ByRef rect As RECT) As Boolean

    End Function
    ''' <summary>
    ''' Field order must stay Left, Top, Right, Bottom to match the layout GetWindowRect writes.
    ''' </summary>
    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Public Sub CapturarVentanaAutoCAD()
        Try
            Dim autoCADApp As Object
            DeOptimizeCode()

            ' Intentamos capturar la instancia activa de AutoCAD, pero siempre será el AutoCAD donde se está creando el archivo. 
            autoCADApp = Marshal.GetActiveObject("AutoCAD.Application")
            If autoCADApp Is Nothing Then
                MessageBox.Show("AutoCAD no está abierto.")
                Exit Sub
            End If
            ' The window must be in front because CopyFromScreen copies whatever pixels are
            ' visible at that rectangle.
            AppActivate(autoCADApp.Caption)

            Dim hWnd As IntPtr = GetForegroundWindow()
            Dim rect As New RECT()

            If GetWindowRect(hWnd, rect) Then
                ' Example: Left 100 and Right 1380 give a width of 1280.
                Dim width As Integer = rect.Right - rect.Left
                Dim height As Integer = rect.Bottom - rect.Top

                ' Capturar la ventana de AutoCAD
                Using bitmap As New Bitmap(width, height)
                    Using graphics As Graphics = Graphics.FromImage(bitmap)
                        graphics.CopyFromScreen(New Point(rect.Left, rect.Top), Point.Empty, New Size(width, height))
                    End Using

                    ' Copiar la imagen al portapapeles
                    System.Windows.Forms.Clipboard.SetImage(bitmap)
                    DeOptimizeCode()
                    Dim workbook = excelApp.ActiveWorkbook
                    ' The clipboard image is pasted into Excel's active sheet as a new picture
                    ' shape, which InsertaImagen then sizes and places.
                    AppActivate(excelApp.Caption)

                    Dim hoja = workbook.ActiveSheet

                    hoja.Paste()

                    InsertaImagen()

                End Using
            Else
                MessageBox.Show("No se pudo capturar la pantalla.")
            End If
        Catch ex As Exception
            ' Any COM or drawing failure, including GetActiveObject finding no running instance,
            ' ends here and shows its message.
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub
    Public Sub InsertaImagen()
        Dim croquis As Integer = 1
        Dim posicion As Integer = 1
        Dim difproporcion As Double = 1
        Dim libro As Object = excelApp.ActiveWorkbook
        Dim hoja As Object = libro.ActiveSheet
        ' A1 holds a scale percentage; an empty cell is seeded with 99, so proporcionhoja becomes
        ' 0.99.
        If hoja.Range("A1").Text = "" Then
            hoja.Range("A1").Value = 99
        End If
        Dim proporcionhoja As Double = libro.ActiveSheet.Cells(1, 1).Value / 100
            For Each imagen As Object In hoja.Shapes
                'observo las figuras que se hayan insertado
                If imagen.Type = Office.MsoShapeType.msoPicture And Left(imagen.Name, 2) <> "lg" And imagen.Name <> "GD" Then


                    ' The width of N19:W19 caps the picture width. Example: with a 500-point band
                    ' and a 1000-point picture, difproporcion is 0.5 and the new width is
                    ' Round(1000*0.5*0.99, 2) = 495.
                    If imagen.Width > hoja.Range(hoja.Cells(19, 14), hoja.Cells(19, 23)).Width Then

                        difproporcion = hoja.Range(hoja.Cells(19, 14), hoja.Cells(19, 23)).Width / imagen.Width
                        imagen.Width = Math.Round(imagen.Width * difproporcion * proporcionhoja, 2)

                    End If

                    ' The height of N19:N64 caps the height in the same way.
                    If imagen.Height > hoja.Range(hoja.Cells(19, 14), hoja.Cells(64, 14)).Height Then
                        difproporcion = hoja.Range(hoja.Cells(19, 14), hoja.Cells(64, 14)).Height / imagen.Height
                        imagen.Height = Math.Round(imagen.Height * difproporcion * proporcionhoja, 2)
                    End If

                    Dim Altura_imagen As Double = imagen.Height
                    Dim Ancho_imagen As Double = imagen.Width

                    ' Block x spans from the top of row 19+(x-1)*62 to the top of row 65+(x-1)*62,
                    ' so x=2 covers rows 81 to 127. Candidate corners step by the picture's own
                    ' height and width.
                    For x As Integer = 1 To 10
                        For y As Double = hoja.Cells(19 + (x - 1) * 62, 14).Top To hoja.Cells(65 + (x - 1) * 62, 14).Top Step Altura_imagen
                            For i As Double = hoja.Cells(19, 14).Left To hoja.Range(hoja.Cells(19, 14), hoja.Cells(19, 23)).Width + hoja.Cells(19, 14).Left Step Ancho_imagen
                                If AcomodarCaptura(imagen, i, y, x) Then
                                    imagen.Left = i
                                    imagen.Top = y
                                    imagen.Name = "GD"
                                    ' After a fit, the counters are set to their ends so the y and
                                    ' x loops stop.
                                    x = 10
                                    i = hoja.Range(hoja.Cells(19, 14), hoja.Cells(19, 23)).Width
                                    y = hoja.Cells(65 + (x - 1) * 62, 14).Top
                                End If
                                posicion = posicion + 1

                            Next
                            croquis = croquis + 1

                        Next

                    Next
                End If
            Next

    End Sub

    ''' <summary>
    ''' Returns True when the top-left corner (X,Y) lies in block croquis and the bottom-right
    ''' corner lies strictly inside it. It also needs the figure's centre to be outside every other
    ''' picture, apart from lg-prefixed ones.
    ''' </summary>
    Public Function AcomodarCaptura(figura As Object, X As Double, Y As Double, croquis As Integer) As Boolean
        Dim espacio As Boolean
        Dim esquinaINIELLS(1) As Double
        Dim esquinaFINELLS(1) As Double
        Dim anchura As Double
        Dim altura As Double
        Dim imageneswelll As Object
        Dim libro As Object = excelApp.ActiveWorkbook
        Dim hoja As Object = libro.ActiveSheet

        esquinaINIELLS(0) = hoja.Cells(19, 14).Left
        ' The right limit is the left edge of column 24, one column past the W edge of the scaling
        ' band.
        esquinaFINELLS(0) = hoja.Cells(19, 24).Left

        esquinaINIELLS(1) = hoja.Cells(19 + (croquis - 1) * 62, 14).Top
        esquinaFINELLS(1) = hoja.Cells(65 + (croquis - 1) * 62, 14).Top
        anchura = figura.Width
        altura = figura.Height

        ' Considerando los bordes
        If esquinaINIELLS(0) < X And esquinaFINELLS(0) > X And esquinaINIELLS(1) < Y And esquinaFINELLS(1) > Y Or
           esquinaINIELLS(0) = X And esquinaINIELLS(1) = Y Or
           esquinaINIELLS(0) < X And esquinaFINELLS(0) > X And esquinaINIELLS(1) = Y Or
           esquinaINIELLS(1) < Y And esquinaFINELLS(1) > Y And esquinaINIELLS(0) = X Then
            ' And binds tighter than Or, so the test above accepts a corner strictly inside the
            ' block, at its top-left, on its top edge or on its left edge.
            If esquinaINIELLS(0) < X + anchura And esquinaFINELLS(0) > X + anchura And esquinaINIELLS(1) < Y + altura And esquinaFINELLS(1) > Y + altura Then
                espacio = True
            End If
        End If
        If espacio = True Then

            ' Only the candidate's centre point is tested, so a picture that merely overlaps
            ' another's edge still passes.
            For Each imageneswelll In hoja.Shapes
                'observo las figuras que se hayan insertado
                If imageneswelll.Type = Office.MsoShapeType.msoPicture And Left(imageneswelll.Name, 2) <> "lg" And imageneswelll.Name <> figura.Name Then
                    ' The corner arrays are reused here to hold the other picture's box.
                    esquinaINIELLS(0) = imageneswelll.Left
                    esquinaFINELLS(0) = imageneswelll.Left + imageneswelll.Width
                    esquinaINIELLS(1) = imageneswelll.Top
                    esquinaFINELLS(1) = imageneswelll.Top + imageneswelll.Height

                    If esquinaINIELLS(0) < X + anchura * 0.5 And esquinaFINELLS(0) > X + anchura * 0.5 And esquinaINIELLS(1) < Y + altura * 0.5 And esquinaFINELLS(1) > Y + altura * 0.5 Then
                        espacio = False
                        Exit For

                    End If
                End If
            Next
        End If

        Return espacio
    End Function


End Module
