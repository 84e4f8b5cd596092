' Resizes the picture shapes on the active Excel sheet and packs them, first fit, into a frame
' over columns N to W, in up to ten stacked vertical bands. re_acomodaImagen renames every picture
' not starting with "lg" to "CAPTURA" and scales it to the frame width times the percentage in A1.
' It then walks candidate top-left corners band by band and asks re_acomodarCaptura whether each
' spot is free. A placed picture is renamed "CAP-GD-n", so it blocks later spots while pictures
' still named "CAPTURA" do not. acomodarCaptura runs the same test but lets every other picture
' block.
Imports Microsoft.Office.Interop

Module AjustarCapturaModule
    'renombrar captura
    Sub re_acomodaImagen()
        DeOptimizeCode()
        Dim objetoDXF As Excel.Shape
        Dim exc As Object = excelApp.Application
        Dim libro As Object = excelApp.ActiveWorkbook
        Dim hoja As Object = exc.ActiveSheet
        Dim comodin As Object = exc.Cells

        Dim difproporcion As Double


        Dim contadorFigv As Integer = 0
        Dim numSegmentoV, numSegmentoH, numCroquis As Integer
        Dim Altura_imagen, Ancho_imagen As Double
        Dim proporcionhoja, pInicialX, pInicialY As Double


        numSegmentoV = 1
        numSegmentoH = 1


        difproporcion = 1

        ' An empty A1 is seeded with 99, so by default pictures end at 99% of the frame size.
        If libro.ActiveSheet.Cells(1, 1).Text = "" Then
            libro.ActiveSheet.Cells(1, 1).Value = 99
        End If

        ' Example: A1 = 99 gives a factor of 0.99.
        proporcionhoja = libro.ActiveSheet.Cells(1, 1).Value / 100


        'renombrar capturas
        For Each objetoDXF In hoja.Shapes
            ' Names starting with "lg" are never touched.
            If objetoDXF.Type = Office.MsoShapeType.msoPicture And Left(objetoDXF.Name, 2) <> "lg" Then
                ' Renaming every picture first matters: re_acomodarCaptura ignores shapes named
                ' "CAPTURA", so pictures not yet placed never block a spot.
                objetoDXF.Name = "CAPTURA"
            End If
        Next

        'acomodar capturas
        For Each objetoDXF In hoja.Shapes
            If objetoDXF.Type = Office.MsoShapeType.msoPicture And Left(objetoDXF.Name, 2) <> "lg" And Left(objetoDXF.Name, 2) <> "GD" Then
                If objetoDXF.Width > exc.Range(exc.Cells(19, 14), exc.Cells(19, 23)).Width Then
                    ' Example: a frame 500 wide and a picture 800 wide give a ratio of 0.625, so
                    ' the new width is 800 × 0.625 × 0.99 = 495.
                    difproporcion = exc.Range(exc.Cells(19, 14), exc.Cells(19, 23)).Width / objetoDXF.Width
                    objetoDXF.Width = (Math.Round(objetoDXF.Width * difproporcion * proporcionhoja, 2))
                End If

                If objetoDXF.Height > exc.Range(exc.Cells(19, 14), exc.Cells(64, 14)).Height Then
                    difproporcion = exc.Range(exc.Cells(19, 14), exc.Cells(64, 14)).Height / objetoDXF.Height
                    objetoDXF.Height = (Math.Round(objetoDXF.Height * difproporcion * proporcionhoja, 2))
                End If

                ' The width is reset to the scaled frame width whatever the steps above did, so
                ' every picture placed here is as wide as the frame times the A1 factor.
                objetoDXF.Width = exc.Range(exc.Cells(19, 14), exc.Cells(19, 23)).Width * proporcionhoja


                ' Candidate spots tile the frame by picture size.
                Altura_imagen = objetoDXF.Height
                Ancho_imagen = objetoDXF.Width

                ' Band n runs from row 19+(n-1)*62 to row 65+(n-1)*62, so band 2 covers rows 81 to
                ' 127. Y steps by the picture's height and X by its width inside each band.
                For numCroquis = 1 To 10
                    'CALCULO DE LOS LIMITES VERTICALES DONDE SE CARGARA LA CAPTURA
                    For pInicialY = exc.Cells(19 + (numCroquis - 1) * 62, 14).Top To exc.Cells(65 + (numCroquis - 1) * 62, 14).Top Step Altura_imagen
                        'CALCULO DE LOS LIMITES HORIZONTALES DONDE SE CARGARA LA CAPTURA
                        For pInicialX = exc.Cells(19, 14).Left To (exc.Range(exc.Cells(19, 14), exc.Cells(19, 23)).Width + exc.Cells(19, 14).Left) Step Ancho_imagen
                            ' The first spot that passes is taken, trying positions left to right,
                            ' then top to bottom, then band by band.
                            If (re_acomodarCaptura(objetoDXF, pInicialX, pInicialY, numCroquis)) Then
                                'PONIENDOLE NUEVA POSICION
                                objetoDXF.Left = (pInicialX)
                                objetoDXF.Top = (pInicialY)
                                objetoDXF.Name = "CAP-GD-" & contadorFigv
                                contadorFigv += 1
                                ' VB evaluates For limits once, so pushing numCroquis and
                                ' pInicialY to their end values stops the band and row loops after
                                ' this placement. A picture that fits nowhere keeps its "CAPTURA"
                                ' name and its position.
                                numCroquis = 10
                                pInicialX = exc.Range(exc.Cells(19, 14), exc.Cells(19, 23)).Width
                                pInicialY = exc.Cells(65 + (numCroquis - 1) * 62, 14).Top
                            End If
                            numSegmentoH += 1
                        Next
                        numSegmentoV += 1
                    Next
                Next

            End If
        Next


    End Sub

    ''' <summary>
    ''' Returns False (the Nothing default) unless the frame and overlap checks pass.
    ''' </summary>
    Function re_acomodarCaptura(figura As Excel.Shape, X As Double, Y As Double, croquis As Integer) As Boolean
        DeOptimizeCode()
        re_acomodarCaptura = Nothing

        Dim objetoDXF As Excel.Shape


        Dim exc As Object = excelApp.Application
        Dim libro As Object = excelApp.ActiveWorkbook
        Dim hoja As Object = exc.ActiveSheet
        Dim comodin As Object = exc.Cells

        ' Index 0 holds the horizontal pair (left, right edge of N:W, taken as the left of column
        ' X) and index 1 holds the vertical pair for the band.
        Dim limHX(1) As Double
        Dim limHY(1) As Double

        limHX(0) = comodin(19, 14).Left
        limHY(0) = comodin(19, 24).Left

        limHX(1) = comodin(19 + (croquis - 1) * 62, 14).Top
        limHY(1) = comodin(65 + (croquis - 1) * 62, 14).Top

        Dim ancho_figura As Double = figura.Width
        Dim alto_figura As Double = figura.Height


        ' The top-left corner may sit strictly inside the band, on its left or top edge, or on the
        ' corner itself, but not on its right or bottom edge.
        If (limHX(0) < X And limHY(0) > X And limHX(1) < Y And limHY(1) > Y) Or
            (limHX(0) = X And limHX(1) = Y) Or
           (limHX(0) < X And limHY(0) > X And limHX(1) = Y) Or
           (limHX(1) < Y And limHY(1) > Y And limHX(0) = X) Then


            ' The far corner must lie strictly inside too. Example: with the frame from 100 to 600
            ' and a width of 495, X = 100 reaches 595 and passes, while X = 595 reaches 1090 and
            ' fails.
            If (limHX(0) < X + ancho_figura And limHY(0) > X + ancho_figura And limHX(1) < Y + alto_figura And limHY(1) > Y + alto_figura) Then
                re_acomodarCaptura = True

                For Each objetoDXF In hoja.Shapes
                    ' The limit arrays are reused for each other picture's rectangle. A spot is
                    ' rejected only when that rectangle strictly contains the candidate's centre,
                    ' so pictures may still partly overlap.
                    If objetoDXF.Type = Office.MsoShapeType.msoPicture And Left(objetoDXF.Name, 2) <> "lg" And objetoDXF.Name <> figura.Name And objetoDXF.Name <> "CAPTURA" Then
                        limHX(0) = objetoDXF.Left
                        limHY(0) = objetoDXF.Left + objetoDXF.Width
                        limHX(1) = objetoDXF.Top
                        limHY(1) = objetoDXF.Top + objetoDXF.Height
                        ' The probe point is the picture's centre: half its width across, half its height down.
                        If (limHX(0) < X + (ancho_figura * 0.5) And limHY(0) > X + (ancho_figura * 0.5) And limHX(1) < Y + (alto_figura * 0.5) And limHY(1) > Y + (alto_figura * 0.5)) Then
                            re_acomodarCaptura = False
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

    End Function

    ''' <summary>
    ''' Same bounds and centre test as re_acomodarCaptura.
    ''' </summary>
    Function acomodarCaptura(figura As Excel.Shape, X As Double, Y As Double, croquis As Integer) As Boolean
        DeOptimizeCode()

        Dim objetoDXF As Excel.Shape


        Dim exc As Object = excelApp.Application
        Dim libro As Object = excelApp.ActiveWorkbook
        Dim hoja As Object = exc.ActiveSheet
        Dim comodin As Object = exc.Cells

        Dim limHX(1) As Double
        Dim limHY(1) As Double

        limHX(0) = comodin(19, 14).Left
        limHY(0) = comodin(19, 24).Left

        limHX(1) = comodin(19 + (croquis - 1) * 62, 14).Top
        limHY(1) = comodin(65 + (croquis - 1) * 62, 14).Top

        Dim ancho_figura As Double = figura.Width
        Dim alto_figura As Double = figura.Height


        If (limHX(0) < X And limHY(0) > X And limHX(1) < Y And limHY(1) > Y) Or
            (limHX(0) = X And limHX(1) = Y) Or
           (limHX(0) < X And limHY(0) > X And limHX(1) = Y) Or
           (limHX(1) < Y And limHY(1) > Y And limHX(0) = X) Then


            If (limHX(0) < X + ancho_figura And limHY(0) > X + ancho_figura And limHX(1) < Y + alto_figura And limHY(1) > Y + alto_figura) Then
                acomodarCaptura = True

                For Each objetoDXF In hoja.Shapes
                    ' Unlike re_acomodarCaptura, pictures named "CAPTURA" also block here; only
                    ' "lg" pictures and ones with the same name as figura are skipped.
                    If objetoDXF.Type = Office.MsoShapeType.msoPicture And Left(objetoDXF.Name, 2) <> "lg" And objetoDXF.Name <> figura.Name Then
                        limHX(0) = objetoDXF.Left
                        limHY(0) = objetoDXF.Left + objetoDXF.Width
                        limHX(1) = objetoDXF.Top
                        limHY(1) = objetoDXF.Top + objetoDXF.Height
                        If (limHX(0) < X + (ancho_figura * 0.5) And limHY(0) > X + (ancho_figura * 0.5) And limHX(1) < Y + (alto_figura * 0.5) And limHY(1) > Y + (alto_figura * 0.5)) Then
                            acomodarCaptura = False
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

    End Function

End Module
