Imports System.Data
Imports MySql.Data.MySqlClient

' Licences: cfg.txt, act-cde.txt, the licence check's refusals and the licence administration,
' against the MariaDB that the SELVIMEX_DB_* settings name (.ci/run starts it and loads src/licenses.sql).
' No test makes a licence that ValidateLicense accepts.
Public Class LicenceTests
    Implements IDisposable

    ''' <summary>
    ''' Both files sit next to the test assembly. The constructor overwrites them and Dispose puts
    ''' them back.
    ''' </summary>
    Private Shared ReadOnly Cfg As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cfg.txt")
    Private Shared ReadOnly Act As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "act-cde.txt")
    ''' <summary>
    ''' An unset SELVIMEX_DB_ variable gives Nothing, which the interpolation renders as empty.
    ''' </summary>
    Private Shared ReadOnly ConnStr As String = $"Server={Env("HOST")};Port={Env("PORT")};Database={Env("NAME")};" &
        $"Uid={Env("USER")};Pwd={Env("PASSWORD")};SslMode=None"
    ''' <summary>
    ''' For each file, this holds its original bytes, or Nothing when the file did not exist.
    ''' Dispose then rewrites the file or deletes it.
    ''' </summary>
    Private ReadOnly saved As New Dictionary(Of String, Byte())
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own code. The "test-"
    ''' start lets Dispose's LIKE 'test-%' remove every licence and client made here.
    ''' </summary>
    Private ReadOnly code As String = "test-" & Guid.NewGuid().ToString("N")

    Private Shared Function Env(name As String) As String
        Return Environment.GetEnvironmentVariable("SELVIMEX_DB_" & name)
    End Function

    Public Sub New()
        For Each f In {Cfg, Act}
            saved(f) = If(File.Exists(f), File.ReadAllBytes(f), Nothing)
        Next
        ' cfg.txt is rewritten, encrypted, with the connection string built from the settings. It
        ' is loaded straight away so the tests run against the database those settings name.
        File.WriteAllText(Cfg, CryptoHelper.Encrypt(ConnStr))
        LoadConnStr()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Licences are deleted before clients.
        Sql("DELETE FROM project_licenses WHERE activation_code LIKE 'test-%'")
        Sql("DELETE FROM project_clients WHERE name LIKE 'test-%'")
        For Each kv In saved
            If kv.Value Is Nothing Then File.Delete(kv.Key) Else File.WriteAllBytes(kv.Key, kv.Value)
        Next
    End Sub

    ' Runs SQL with parameters @0, @1, ... and gives the first value it returns.
    Private Shared Function Sql(text As String, ParamArray args() As Object) As Object
        ' Parameters are named @0, @1 and so on, following args. Each call opens its own
        ' connection, which Using closes. After an "INSERT …; SELECT LAST_INSERT_ID()",
        ' ExecuteScalar gives the new id.
        Using conn As New MySqlConnection(ConnStr), cmd As New MySqlCommand(text, conn)
            For i = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@" & i, args(i))
            Next
            conn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Function AddLicence(active As Boolean, days As Integer, used As Integer, Optional client As Integer = 0) As Integer
        ' Each licence has one seat (max_connections 1) and empty JSON serial and product lists.
        ' It expires days from now, so −1 is already past. Client 0 is used unless a client is
        ' passed.
        Return CInt(Sql("INSERT INTO project_licenses (client_id, activation_code, used_connections, max_connections, " &
            "creation_date, expiration_date, serials_associated, available_products, is_active) " &
            "VALUES (@0, @1, @2, 1, NOW(), @3, '[]', '[]', @4); SELECT LAST_INSERT_ID()", client, code, used, Date.Now.AddDays(days), active))
    End Function

    Private Function AddClient() As Integer
        Return CInt(Sql("INSERT INTO project_clients (name) VALUES (@0); SELECT LAST_INSERT_ID()", code))
    End Function

    Private Function Licence(columns As String) As String
        ' The expression is placed into the SELECT as given, and only this test's licence is read.
        Return CStr(Sql("SELECT " & columns & " FROM project_licenses WHERE activation_code = @0", code))
    End Function

    ' LoadConnStr and DbConnectionConnect in a new AppDomain, as the add-in starts: gives the error ("" when
    ' connected) and the connection string used.
    Private Shared Function FreshConnect() As String()
        ' The new domain takes this domain's setup, so it loads the same assemblies but starts
        ' with fresh Shared state, as the add-in does when it starts. Results come back through
        ' SetData and GetData because the two domains share no statics.
        Dim domain = AppDomain.CreateDomain("fresh", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            domain.DoCallBack(AddressOf LoadAndConnect)
            Return {CStr(domain.GetData("error")), CStr(domain.GetData("connection"))}
        Finally
            ' Unloading in Finally discards the domain even when the callback throws.
            AppDomain.Unload(domain)
        End Try
    End Function

    Private Shared Sub LoadAndConnect()
        ' err stays "" when loading and connecting both succeed.
        Dim err = ""
        Try
            LoadConnStr()
            DbConnectionConnect()
            dbConn.Close()
        Catch ex As Exception
            err = ex.Message
        End Try
        AppDomain.CurrentDomain.SetData("error", err)
        AppDomain.CurrentDomain.SetData("connection", dbConn?.ConnectionString)
    End Sub

    <Fact>
    Public Sub CfgTxtConnectsToTheDatabase()
        ' This uses the connection string the constructor loaded.
        DbConnectionConnect()
        Assert.Equal(Env("NAME"), New MySqlCommand("SELECT DATABASE()", dbConn).ExecuteScalar())
        dbConn.Close()
    End Sub

    <Fact>
    Public Sub MissingOrUnreadableCfgTxtLeavesNoConnectionString()
        ' Both cases, a missing file and a plain-text file that cannot be decrypted, must give the
        ' connect error and leave no connection string.
        For Each content In {Nothing, "sin cifrar"}
            If content Is Nothing Then File.Delete(Cfg) Else File.WriteAllText(Cfg, content)
            Dim result = FreshConnect()
            Assert.StartsWith("Error al conectar a la base de datos: ", result(0))
            Assert.Equal("", result(1))
        Next
    End Sub

    <Fact>
    Public Sub GenerateConnStrFileWritesCfgTxtAgain()
        File.Delete(Cfg)
        ' GenerateConnStrFile writes the same connection string again, encrypted, and a fresh
        ' start then connects without error.
        GenerateConnStrFile()
        Assert.Equal(ConnStr, CryptoHelper.Decrypt(File.ReadAllText(Cfg)))
        Assert.Equal("", FreshConnect()(0))
    End Sub

    <Fact>
    Public Sub LicenseFileRoundTrips()
        SaveLicenseFile(New LicenseFileData With {.activation_code = code, .failed_attempts = 2, .admin_role = True,
            .next_check_date = New Date(2030, 1, 2), .available_products = New List(Of String) From {"Libre"}})
        ' The code must not show in plain text in act-cde.txt.
        Assert.DoesNotContain(code, File.ReadAllText(Act))
        Dim back = LoadLicenseFile()
        ' The date is compared after ToLocalTime and as yyyy-MM-dd only.
        Assert.Equal({code, "2", "True", "2030-01-02", "Libre"}, {back.activation_code, CStr(back.failed_attempts),
            CStr(back.admin_role), back.next_check_date.ToLocalTime().ToString("yyyy-MM-dd"), back.available_products.Single()})
    End Sub

    <Fact>
    Public Sub LoadLicenseFileGivesNothingForAMissingOrCorruptFile()
        File.Delete(Act)
        Assert.Null(LoadLicenseFile())
        File.WriteAllText(Act, "dañado")
        Assert.Null(LoadLicenseFile())
        ' Text that decrypts but is not JSON also gives Nothing.
        File.WriteAllText(Act, CryptoHelper.Encrypt("no es JSON"))
        Assert.Null(LoadLicenseFile())
    End Sub

    <Fact>
    Public Sub LicenseVerificationProcessStopsWithoutTheBoardSerial()
        Const message = "No se ha podido obtener el número serial del equipo, loc cual impide el proceso de activación de su licencia, operación cancelada."
        Dim result As Dictionary(Of String, Object) = Nothing
        ' Here no board serial is found. The one dialog is answered "OK", and the same message
        ' comes back in the result.
        Dim seen = Dialogs.Run(Sub() result = LicenseVerificationProcess(), "OK")
        Assert.EndsWith(": " & message, Assert.Single(seen))
        Assert.Equal({False, message}, {result("success"), result("message")})
    End Sub

    ' active -1: no licence with that code. Each licence has one seat.
    <Theory>
    <InlineData(-1, 30, 0, "", "Código de activación no válido.")>
    <InlineData(0, 30, 0, "", "La licencia está inactiva.")>
    <InlineData(1, -1, 0, "", "La licencia ha expirado.")>
    <InlineData(1, 30, 1, "", "Licencia inválida para este equipo. Ha alcanzado el máximo número de equipos registrados")>
    <InlineData(1, 30, 0, "No", "Licencia inválida para este equipo")>
    Public Sub ValidateLicenseRefuses(active As Integer, days As Integer, used As Integer, answer As String, message As String)
        ' With active −1 no row is inserted, so the code is unknown. used = 1 fills the one seat,
        ' and answering "No" to the "Registrar nuevo equipo" prompt refuses the computer.
        If active >= 0 Then AddLicence(active = 1, days, used)
        Dim data As New LicenseFileData With {.activation_code = code}
        Dim err As Exception = Nothing
        Dim seen = Dialogs.Run(Sub() err = Record.Exception(Function() ValidateLicense(data, "este-equipo")),
                               If(answer = "", New String() {}, {answer}))
        Assert.Equal("Error al validar la licencia: " & message, err.Message)
        Assert.False(data.allow_attempts)
        ' Only the "No" case shows a dialog. Its caption, the text before the first ":", is
        ' "Registrar nuevo equipo".
        Assert.Equal(If(answer = "", New String() {}, {"Registrar nuevo equipo"}), seen.Select(Function(s) s.Split(":"c)(0)))
    End Sub

    <Fact>
    Public Sub AddNewSerialToLicenseRegistersTheComputer()
        AddLicence(False, 30, 0) ' inactive, so the computer registered gets no licence
        Dim seen = Dialogs.Run(Sub() AddNewSerialToLicense(code, New List(Of String), "equipo-1"), "OK")
        Assert.StartsWith("Registro exitoso: El equipo ha sido registrado correctamente", Assert.Single(seen))
        ' Registering raises used_connections from 0 to 1 and stores one serial.
        Assert.Equal("1|1", Licence("CONCAT_WS('|', used_connections, JSON_LENGTH(serials_associated))"))
        ' The serial is stored encrypted.
        Assert.Equal("equipo-1", CryptoHelper.Decrypt(Licence("JSON_VALUE(serials_associated, '$[0]')")))
    End Sub

    <Fact>
    Public Sub AddNewLicenseStoresTheLicence()
        Dim client = AddClient()
        Dim item As New LicensesFormItem With {.ClientId = client, .ActivationCode = code, .MaxConnections = 3,
            .ExpirationDate = New Date(2031, 5, 6), .IsActive = False, .SerialList = {CryptoHelper.Encrypt("equipo-a")}.ToList(),
            .AvailableProducts = {"Libre", "Estructura"}.ToList()}
        Dim seen = Dialogs.Run(Sub() AddNewLicense(item), "OK")
        Assert.Equal({"Licencia de Cuantificador Generada: Licencia creada exitosamente."}, seen)
        ' The row keeps the item's values, with used_connections 0 and admin_role 0. The products
        ' are stored as a JSON array in the given order.
        Assert.Equal($"{client}|3|0|2031-05-06|0|0|[""Libre"",""Estructura""]", Licence("CONCAT_WS('|', client_id, max_connections, " &
            "used_connections, DATE(expiration_date), is_active, admin_role, available_products)"))
        Assert.Equal("equipo-a", CryptoHelper.Decrypt(Licence("JSON_VALUE(serials_associated, '$[0]')")))
    End Sub

    <Fact>
    Public Sub GetCurrentLicensesListsLicencesWithTheirClient()
        ' The client's name is this test's code, so the Cliente column must show it.
        AddLicence(False, 30, 0, AddClient())
        Dim table = GetCurrentLicenses()
        Assert.Equal({"ID", "Cliente", "ID Cliente", "Código de Activación", "Conexiones Usadas", "Máx. Conexiones",
            "Fecha de Creación", "Fecha de Expiración", "Estatus", "ver_detalles", "available_products", "admin_role"},
            table.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName))
        Dim row = table.Rows.Cast(Of DataRow)().Single(Function(r) CStr(r("Código de Activación")) = code)
        Assert.Equal({code, "Ver detalles"}, {row("Cliente"), row("ver_detalles")})
    End Sub

    <Fact>
    Public Sub UpdateLicenseChangesTheLicenceOrWarns()
        Dim id = AddLicence(False, 30, 0)
        Dim item As New LicensesFormItem With {.ActivationCode = code, .MaxConnections = 5, .ExpirationDate = New Date(2032, 1, 1),
            .IsActive = False, .AvailableProducts = {"Libre"}.ToList()}
        Dim seen = Dialogs.Run(Sub() UpdateLicense(id, item), "OK")
        ' The id −1 matches no licence, which gives the warning instead of a change.
        seen.AddRange(Dialogs.Run(Sub() UpdateLicense(-1, item), "OK"))
        Assert.Equal({"Licencia de Cuantificador Actualizada: Licencia actualizada correctamente.",
            "Advertencia: No se encontró la licencia para actualizar."}, seen)
        ' The row now shows the values from the first update.
        Assert.Equal("5|2032-01-01|[""Libre""]", Licence("CONCAT_WS('|', max_connections, DATE(expiration_date), available_products)"))
    End Sub
End Class
