' Holds one shared MySQL connection whose connection string is stored encrypted in cfg.txt beside
' the executable. LoadConnStr should run before DbConnectionConnect, which closes any open
' connection and then opens a new one.
Imports MySql.Data.MySqlClient
Imports System.IO

Module DatabaseModule
    Public dbConn As MySqlConnection
    Private ReadOnly dbConnStrPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cfg.txt")
    Private connStr As String = ""

    Public Sub GenerateConnStrFile()
        Dim encrypted = CryptoHelper.Encrypt(connStr)
        File.WriteAllText(dbConnStrPath, encrypted)
    End Sub

    Public Sub LoadConnStr()
        ' Without the file, connStr keeps its current value.
        If Not File.Exists(dbConnStrPath) Then Exit Sub
        ' A failed read or decryption is swallowed, leaving connStr unchanged.
        Try
            Dim encryptedContent = File.ReadAllText(dbConnStrPath)
            Dim decryptedContent = CryptoHelper.Decrypt(encryptedContent)

            connStr = decryptedContent
        Catch ex As Exception

        End Try
    End Sub

    Public Sub DbConnectionConnect()
        Try
            ' Closes the previous connection if it is open, so replacing dbConn does not leave it
            ' open.
            DbConnectionDisconnect()

            dbConn = New MySqlConnection(connStr)
            dbConn.Open()

        Catch ex As Exception
            Throw New Exception("Error al conectar a la base de datos: " & ex.Message)
        End Try
    End Sub

    Private Sub DbConnectionDisconnect()
        Try
            If Not dbConn Is Nothing AndAlso dbConn.State = ConnectionState.Open Then
                dbConn.Close()
            End If
        Catch ex As Exception
            Throw New Exception("Error al cerrar la conexión: " & ex.Message)
        End Try
    End Sub
End Module
