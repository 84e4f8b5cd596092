Imports System.Data
Imports System.Data.SQLite
Imports System.IO
Imports System.Management
Imports System.Web.Script.Serialization

Module LicensesModule
    ''' <summary>
    ''' The license file sits in the application's base directory, so every call to save or load
    ''' reads and writes the same single file.
    ''' </summary>
    Private ReadOnly licenseFilePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "act-cde.txt")

    ''' <summary>
    ''' Serializes the whole license record to JSON, encrypts it, and overwrites the license file.
    ''' LicenseVerificationProcess calls this after each outcome so the attempt counter and next
    ''' check date persist.
    ''' </summary>
    Public Sub SaveLicenseFile(data As LicenseFileData)
        Dim serializer As New JavaScriptSerializer()
        ' Serializar como JSON
        Dim jsonData = serializer.Serialize(data)

        ' Only the encrypted text reaches disk, and LoadLicenseFile must reverse exactly this
        ' step.
        Dim encryptedData = CryptoHelper.Encrypt(jsonData)

        File.WriteAllText(licenseFilePath, encryptedData)
    End Sub

    ''' <summary>
    ''' Returns Nothing in two cases: the file is missing, or reading, decrypting or deserializing
    ''' it fails. LicenseVerificationProcess treats both cases alike and asks the user for a new
    ''' activation code.
    ''' </summary>
    Public Function LoadLicenseFile() As LicenseFileData
        If Not File.Exists(licenseFilePath) Then
            Return Nothing
        End If

        Try
            Dim encryptedData As String = File.ReadAllText(licenseFilePath)
            Dim decryptedData As String = CryptoHelper.Decrypt(encryptedData)

            Dim serializer As New JavaScriptSerializer()
            ' Deserializar de JSON a objeto LicenseFileData

            Return serializer.Deserialize(Of LicenseFileData)(decryptedData)

        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Appends the encrypted serial to the caller's list, so that list is changed in place. It then
    ''' writes the full list back and increments used_connections by one in a single UPDATE. The
    ''' count and the list therefore grow together.
    ''' </summary>
    Sub AddNewSerialToLicense(licenseCode, serialList, pcSerial)
        Dim dataSerializer As New JavaScriptSerializer()

        ' Stored serials are encrypted one by one, which is why ValidateLicense decrypts each
        ' entry before comparing.
        serialList.Add(CryptoHelper.Encrypt(pcSerial))

        Dim serializedSerialList As String = dataSerializer.Serialize(serialList)

        Try
            DbConnectionConnect()

            ' The serial list is replaced wholesale rather than merged. A registration written by
            ' another machine between the read in ValidateLicense and this update would be
            ' overwritten.
            Dim query As New MySql.Data.MySqlClient.MySqlCommand("UPDATE project_licenses SET used_connections = used_connections + 1, serials_associated = @serials WHERE activation_code = @code",
                                                                  dbConn)
            query.Parameters.AddWithValue("@serials", serializedSerialList)
            query.Parameters.AddWithValue("@code", licenseCode)
            query.ExecuteNonQuery()
            dbConn.Close()
            MsgBox("El equipo ha sido registrado correctamente, podrá hacer uso del complemento a partir de ahora", vbInformation, "Registro exitoso")
        Catch ex As Exception
            ' Wraps the failure, and ValidateLicense wraps it again with its own prefix. The final
            ' message carries both prefixes.
            Throw New Exception("Error al añadir el registro del equipo: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the motherboard serial through WMI and returns the first result, trimmed. It returns
    ''' an empty string when the query yields nothing or throws. The caller treats an empty string
    ''' as a reason to stop before any license lookup.
    ''' </summary>
    Private Function GetPCSerialNumber() As String
        Try
            Dim searcher As New ManagementObjectSearcher("SELECT SerialNumber FROM Win32_BaseBoard")
            For Each obj As ManagementObject In searcher.Get()
                Return obj("SerialNumber").ToString().Trim()
            Next
        Catch ex As Exception
            Return ""
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Looks up the activation code and fills available_products and admin_role into the passed
    ''' record. It then checks the license in order: active flag, expiry, and finally machine
    ''' registration. Every failure is thrown as an exception; the only normal return value is True.
    ''' Before a definitive rejection it sets allow_attempts to False, so the caller can tell a real
    ''' rejection from a transient error.
    ''' </summary>
    Function ValidateLicense(ByRef licenseData As LicenseFileData, pcSerial As String)
        Dim activationCode As String = licenseData.activation_code

        ' Starts as True so that any failure not marked below, such as a connection error, counts
        ' as a retryable failure in the caller.
        licenseData.allow_attempts = True ' Inicializamos allow_attempts como true

        Try
            DbConnectionConnect()

            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand("SELECT * FROM project_licenses WHERE activation_code = @code LIMIT 1", dbConn)
            cmd.Parameters.AddWithValue("@code", activationCode)

            Dim reader As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()

            If reader.Read() Then
                Dim isActive As Boolean = Convert.ToBoolean(reader("is_active"))
                Dim expirationDate As Date = Convert.ToDateTime(reader("expiration_date"))
                Dim usedConnections As Integer = Convert.ToInt32(reader("used_connections"))
                Dim maxConnections As Integer = Convert.ToInt32(reader("max_connections"))
                Dim serials_associated As String = reader("serials_associated").ToString()
                Dim availableProducts As String = reader("available_products").ToString()
                Dim adminRole As Boolean = Convert.ToBoolean(reader("admin_role"))

                ' The reader and connection are closed before any message box or nested database
                ' call. AddNewSerialToLicense reopens the connection on its own.
                reader.Close()
                dbConn.Close()

                Dim localSerializer As JavaScriptSerializer = New JavaScriptSerializer()
                ' serials_associated and available_products hold JSON arrays of strings, the same
                ' format AddNewLicense writes.
                Dim serialList As List(Of String) = localSerializer.Deserialize(Of List(Of String))(serials_associated)
                Dim decryptedSerialsList As New List(Of String)

                Dim avaliableProductsList = localSerializer.Deserialize(Of List(Of String))(availableProducts)
                ' These fields are copied into the record before any check can throw. As a result,
                ' they are set even when validation then fails.
                licenseData.available_products = avaliableProductsList
                licenseData.admin_role = adminRole

                For Each r As String In serialList
                    decryptedSerialsList.Add(CryptoHelper.Decrypt(r))
                Next

                If Not isActive Then
                    licenseData.allow_attempts = False
                    Throw New Exception("La licencia está inactiva.")
                End If

                ' Expiry is compared with local time, and a date equal to now already counts as
                ' expired.
                If expirationDate <= Date.Now Then
                    licenseData.allow_attempts = False
                    Throw New Exception("La licencia ha expirado.")
                End If

                ' Blocks an unregistered machine only when every slot is used. For example, with
                ' used_connections 3 and max_connections 3 a new serial is rejected, while with 2
                ' and 3 it reaches the prompt below.
                If Not decryptedSerialsList.Contains(pcSerial) And usedConnections >= maxConnections Then
                    licenseData.allow_attempts = False
                    Throw New Exception("Licencia inválida para este equipo. Ha alcanzado el máximo número de equipos registrados")
                End If

                ' A registered serial passes whatever the connection count. Only a new machine
                ' consumes a slot.
                If Not decryptedSerialsList.Contains(pcSerial) And usedConnections < maxConnections Then
                    Dim addNewRegister = MsgBox("Este equipo no se encuentra registrado para usar el complemento, ¿desea incluir un nuevo registro?", vbYesNo + vbQuestion, "Registrar nuevo equipo")
                    If addNewRegister = vbNo Then
                        licenseData.allow_attempts = False
                        Throw New Exception("Licencia inválida para este equipo")

                    Else
                        ' Registering adds the serial and increments the count, so the license
                        ' then validates for this machine.
                        AddNewSerialToLicense(activationCode, serialList, pcSerial)

                    End If
                End If
            Else
                licenseData.allow_attempts = False
                Throw New Exception("Código de activación no válido.")
            End If

            Return True
        Catch ex As Exception
            ' Every exception, including the definitive ones above, leaves here with this prefix.
            ' allow_attempts is what tells the caller which kind it was.
            Throw New Exception("Error al validar la licencia: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Drives the whole check and returns a dictionary with keys success, data and message. It
    ''' first reads the machine serial, then loads the license file or asks for a code, and then
    ''' validates. On success it saves the record with a new check date. On a retryable failure it
    ''' counts the attempt and may still report success.
    ''' </summary>
    Function LicenseVerificationProcess() As Dictionary(Of String, Object)
        Dim licenseData As LicenseFileData = LoadLicenseFile()
        Dim result As New Dictionary(Of String, Object) From {
            {"success", False},
            {"data", Nothing},
            {"message", ""}
        }
        Try

            Dim pcSerial = GetPCSerialNumber()

            ' Without a serial no registration comparison is possible, so the process stops here
            ' with success False.
            If pcSerial = "" Then
                Dim messsage = "No se ha podido obtener el número serial del equipo, loc cual impide el proceso de activación de su licencia, operación cancelada."
                MsgBox(messsage, vbExclamation)
                result("message") = messsage
                Return result
            End If

            ' Si no existe archivo o está corrupto
            If licenseData Is Nothing Then
                Dim activationCodeInput As String = InputBox("Ingrese su código de activación:", "Activación requerida")
                If Not String.IsNullOrWhiteSpace(activationCodeInput) Then
                    ' Only the code is known at this point. Date.MinValue marks the next check
                    ' date as already due, and the counter starts at zero.
                    licenseData = New LicenseFileData With {
                        .activation_code = activationCodeInput,
                        .next_check_date = Date.MinValue,
                        .failed_attempts = 0
                    }
                Else
                    Dim messsage = "No se ingresó ningún código. El proceso de activación se canceló."
                    MsgBox(messsage, vbExclamation)
                    result("message") = messsage
                    Return result
                End If
            End If

            ' ValidateLicense may update licenseData through ByRef and may show its own prompts,
            ' including the new-machine registration.
            Dim isValid As Boolean = ValidateLicense(licenseData, pcSerial)

            If Not isValid Then
                Dim messsage = "La licencia no es válida, si necesita mayor información, contacte a su administrador."
                MsgBox(messsage, vbCritical)
                result("message") = messsage
                licenseData.failed_attempts += 1
                SaveLicenseFile(licenseData)
                Return result
            End If

            ' A successful check pushes the next check two days ahead and clears any counted
            ' failures.
            licenseData.next_check_date = Date.Now.AddDays(2)
            licenseData.failed_attempts = 0

            result("data") = licenseData

            SaveLicenseFile(licenseData)
            result("success") = True

        Catch ex As Exception
            MsgBox(ex.Message, vbCritical, "CYBETRA - Cuantificador - Error al verificar licencia")

            ' A definitive rejection (inactive, expired, no free slot, declined registration or
            ' unknown code) returns failure. It does not count an attempt and does not save the
            ' file.
            If licenseData.allow_attempts = False Then
                Return result
            End If

            ' Retryable failures, such as a database error, count against a budget of three.
            licenseData.failed_attempts += 1

            Dim allowedFails As Integer = 3
            ' Worked example: failed_attempts was 1 and becomes 2, leaving 1 remaining. The record
            ' is saved, the user is warned, and success is still True, so the program keeps
            ' running. From 2 the count reaches 3 and remaining is 0, so the file is deleted and
            ' success stays False.
            Dim remainingAttempts As Integer = allowedFails - licenseData.failed_attempts

            ' The file is saved before the possible delete below, so on the last attempt the
            ' freshly saved file is what gets removed.
            SaveLicenseFile(licenseData)

            If remainingAttempts > 0 Then
                MsgBox($"Su accesso se inhabilitará despues de 3 intentos fallidos, le quedan {remainingAttempts} intentos", vbExclamation)
                result("success") = True

            End If

            ' Deleting the file forces the next run back to the activation-code prompt.
            If remainingAttempts = 0 And licenseData IsNot Nothing Then
                File.Delete(licenseFilePath)
            End If


        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns every license, joined with its client. The LEFT JOIN keeps licenses whose client_id
    ''' matches no client, with empty client columns. The constant ver_detalles column gives each
    ''' row a fixed text value. available_products and admin_role are returned raw without aliases.
    ''' On error the user sees a message and the method returns Nothing rather than an empty table.
    ''' </summary>
    Public Function GetCurrentLicenses() As DataTable
        Dim licensesDT As New DataTable()
        Try
            DbConnectionConnect()
            Dim query As String = "SELECT 
                                    a.id As 'ID', b.name as 'Cliente',b.id as 'ID Cliente', a.activation_code as 'Código de Activación' , a.used_connections as 'Conexiones Usadas',
                                    a.max_connections as 'Máx. Conexiones', a.creation_date as 'Fecha de Creación', a.expiration_date as 'Fecha de Expiración',
                                    a.is_active as 'Estatus', 'Ver detalles' AS ver_detalles, a.available_products, a.admin_role
                                    FROM project_licenses a
                                    LEFT JOIN
                                    project_clients b ON a.client_id = b.id
                                    "
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(query, dbConn)
            Dim adapter As New MySql.Data.MySqlClient.MySqlDataAdapter(cmd)

            adapter.Fill(licensesDT)
            dbConn.Close()

            Return licensesDT

        Catch ex As Exception
            MessageBox.Show("Error al cargar licencias: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Inserts a license with the form's serial and product lists stored as JSON arrays. The
    ''' creation date is the local time of the call. used_connections and admin_role are not in the
    ''' column list, so their starting values come from the table.
    ''' </summary>
    Public Sub AddNewLicense(license As LicensesFormItem)
        Dim currentDate = DateTime.Now

        Dim dataSerializer As New JavaScriptSerializer()

        Dim serializedSerialList As String = dataSerializer.Serialize(license.SerialList)
        Dim serializedAvailableProductsList As String = dataSerializer.Serialize(license.AvailableProducts)

        Try
            DbConnectionConnect()
            Dim query As String = "
            INSERT INTO project_licenses (
                client_id,
                activation_code, 
                max_connections,
                creation_date,
                expiration_date,
                serials_associated,
                available_products,
                is_active
            )
            VALUES (
                @client_id,
                @activation_code, 
                @max_connections,
                @creation_date,
                @expiration_date,
                @serials_associated,
                @available_products,
                @is_active
            )
        "
            Using cmd As New MySql.Data.MySqlClient.MySqlCommand(query, dbConn)
                cmd.Parameters.AddWithValue("@client_id", license.ClientId)
                cmd.Parameters.AddWithValue("@activation_code", license.ActivationCode)
                cmd.Parameters.AddWithValue("@max_connections", license.MaxConnections)
                cmd.Parameters.AddWithValue("@creation_date", currentDate)
                cmd.Parameters.AddWithValue("@expiration_date", license.ExpirationDate)
                cmd.Parameters.AddWithValue("@serials_associated", serializedSerialList)
                cmd.Parameters.AddWithValue("@available_products", serializedAvailableProductsList)
                ' The flag is sent as 1 or 0 instead of a Boolean.
                cmd.Parameters.AddWithValue("@is_active", If(license.IsActive, 1, 0))

                cmd.ExecuteNonQuery()
            End Using

            MessageBox.Show("Licencia creada exitosamente.", "Licencia de Cuantificador Generada", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            Throw New ApplicationException("Error al crear la licencia: " & ex.Message)
        Finally
            ' The connection is closed on both success and failure, even after the exception has
            ' been rewrapped.
            If dbConn.State = ConnectionState.Open Then
                dbConn.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Updates the editable fields of the license with the given id. serials_associated and
    ''' used_connections are left untouched, so machines already registered stay registered after an
    ''' edit.
    ''' </summary>
    Public Sub UpdateLicense(licenseId As Integer, license As LicensesFormItem)
        Dim dataSerializer As New JavaScriptSerializer()

        Dim serializedAvailableProductsList As String = dataSerializer.Serialize(license.AvailableProducts)

        Try
            DbConnectionConnect()

            Dim query As String = "
            UPDATE project_licenses SET
                client_id = @client_id,
                activation_code = @activation_code,
                max_connections = @max_connections,
                expiration_date = @expiration_date,              
                available_products = @available_products,
                is_active = @is_active
            WHERE id = @id
        "
            Using cmd As New MySql.Data.MySqlClient.MySqlCommand(query, dbConn)
                cmd.Parameters.AddWithValue("@client_id", license.ClientId)
                cmd.Parameters.AddWithValue("@activation_code", license.ActivationCode)
                cmd.Parameters.AddWithValue("@max_connections", license.MaxConnections)
                cmd.Parameters.AddWithValue("@expiration_date", license.ExpirationDate)
                cmd.Parameters.AddWithValue("@available_products", serializedAvailableProductsList)
                cmd.Parameters.AddWithValue("@is_active", If(license.IsActive, 1, 0))
                cmd.Parameters.AddWithValue("@id", licenseId)

                Dim rowsAffected As Integer = cmd.ExecuteNonQuery()

                ' Zero affected rows is reported as a missing license instead of raising an error.
                If rowsAffected > 0 Then
                    MessageBox.Show("Licencia actualizada correctamente.", "Licencia de Cuantificador Actualizada", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("No se encontró la licencia para actualizar.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End Using

        Catch ex As Exception
            Throw New ApplicationException("Error al actualizar la licencia: " & ex.Message)
        Finally
            If dbConn.State = ConnectionState.Open Then
                dbConn.Close()
            End If
        End Try
    End Sub

End Module
