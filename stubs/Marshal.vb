' Stand-in for COM's running object table (Marshal.GetActiveObject), which Mono does not implement.
' Inside namespace selvimex, VB's name lookup finds this class before the imported
' System.Runtime.InteropServices.Marshal, so the add-in's calls reach it unchanged.
Namespace selvimex
    Public NotInheritable Class Marshal
        Private Shared ReadOnly running As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Registers a running stand-in under its ProgId, as a COM server does.</summary>
        Public Shared Sub RegisterActiveObject(progId As String, obj As Object)
            SyncLock running
                If obj Is Nothing Then running.Remove(progId) Else running(progId) = obj
            End SyncLock
        End Sub

        ''' <summary>Returns the running object, or raises as Windows does (MK_E_UNAVAILABLE) when none runs.</summary>
        Public Shared Function GetActiveObject(progId As String) As Object
            SyncLock running
                If running.ContainsKey(progId) Then Return running(progId)
            End SyncLock
            Throw New System.Runtime.InteropServices.COMException("Operation unavailable (Exception from HRESULT: 0x800401E3 (MK_E_UNAVAILABLE))", &H800401E3)
        End Function
    End Class
End Namespace
