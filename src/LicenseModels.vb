Public Class LicenseFileData
    Public Property isActive As Boolean                ' Estado general
    Public Property activation_code As String          ' Código de activación del archivo
    Public Property next_check_date As DateTime        ' Próxima verificación a la API
    Public Property failed_attempts As Integer         ' Número de intentos fallidos
    Public Property allow_attempts As Boolean          ' Permiso desde la API para reintentar
    ''' <summary>
    ''' This has no initializer, so it is Nothing until assigned.
    ''' </summary>
    Public Property available_products As List(Of String)
    Public Property admin_role As Boolean
End Class

Public Class LicensesFormItem
    Public Property ClientId As Integer
    Public Property ActivationCode As String
    Public Property MaxConnections As Integer
    Public Property ExpirationDate As DateTime
    ''' <summary>
    ''' Both lists start empty, unlike LicenseFileData. IsActive defaults to True.
    ''' </summary>
    Public Property SerialList As New List(Of String)
    Public Property AvailableProducts As New List(Of String)
    Public Property IsActive As Boolean = True
    Public Property AdminRole As Boolean
End Class
