Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class ExcelFormHelper

    <DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function SetParent(ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Private Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr,
                                         ByVal X As Integer, ByVal Y As Integer,
                                         ByVal cx As Integer, ByVal cy As Integer,
                                         ByVal uFlags As UInteger) As Boolean
    End Function

    Private Shared ReadOnly HWND_TOPMOST As IntPtr = New IntPtr(-1)
    Private Shared ReadOnly HWND_NOTOPMOST As IntPtr = New IntPtr(-2)

    ''' <summary>
    ''' NOMOVE and NOSIZE make SetWindowPos ignore the zero coordinates. NOACTIVATE leaves focus
    ''' where it is.
    ''' </summary>
    Private Const SWP_NOMOVE As UInteger = &H2
    Private Const SWP_NOSIZE As UInteger = &H1
    Private Const SWP_NOACTIVATE As UInteger = &H10

    Public Shared Sub ShowOverExcel(form As Form)
        Try
            ' This can be zero when the process has no main window handle.
            Dim hwnd As IntPtr = Process.GetCurrentProcess().MainWindowHandle

            ' Si no se encuentra el handle, intentarlo con FindWindow
            If hwnd = IntPtr.Zero Then
                ' XLMAIN is Excel's main window class. A null title matches the first such window,
                ' which may belong to another Excel instance.
                hwnd = FindWindow("XLMAIN", Nothing)
            End If

            ' If no handle is found, the form is neither reparented nor raised.
            If hwnd <> IntPtr.Zero Then
                ' Establecer Excel como padre del formulario
                SetParent(form.Handle, hwnd)

                ' Traer el formulario al frente temporalmente
                SetWindowPos(form.Handle, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE Or SWP_NOACTIVATE)

                ' Liberar el TopMost para evitar que el form quede bloqueado
                SetWindowPos(form.Handle, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE Or SWP_NOACTIVATE)
            End If
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
            ' Sin las funciones de ventana de user32 (como en Mono), el formulario se muestra sin
            ' padre, igual que cuando no se encuentra la ventana de Excel.
        End Try
    End Sub

End Class
