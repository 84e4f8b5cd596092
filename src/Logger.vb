Imports System.IO

Public Module Logger
    Public ReadOnly logPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log.txt")

    Public Sub LogError(ex As Exception, Optional mensajePersonalizado As String = "")
        Try
            ' Asegurarse de que el directorio exista (ya está en la misma ruta, pero por seguridad)
            Directory.CreateDirectory(Path.GetDirectoryName(logPath))

            ' Formatear el mensaje de error
            Dim logMessage As String = $"[{DateTime.Now}] {mensajePersonalizado}{Environment.NewLine}" &
                                   $"Mensaje: {ex.Message}{Environment.NewLine}" &
                                   $"StackTrace: {ex.StackTrace}{Environment.NewLine}" &
                                   $"----------------------------------------------------{Environment.NewLine}"

            ' Escribir el mensaje de error al archivo de log
            File.AppendAllText(logPath, logMessage)
        Catch ex2 As Exception
            ' Manejar cualquier error al guardar el log, si es necesario
            MessageBox.Show("Error al guardar el log: " & ex2.Message)
        End Try
    End Sub

    Public Sub LogInfo(mensaje As String)
        Try
            ' Formatear el mensaje de información
            Directory.CreateDirectory(Path.GetDirectoryName(logPath))
            Dim logMessage As String = $"[{DateTime.Now}] INFO: {mensaje}{Environment.NewLine}"

            File.AppendAllText(logPath, logMessage)
        Catch

        End Try
    End Sub
End Module
