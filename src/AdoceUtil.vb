' P/Invoke declarations for the Windows CE database-volume calls in coredll.dll: mount, flush and
' unmount a volume, and create a database on one. Each call passes the volume GUID by reference so
' native code can fill it or read it, and returns the native Int32 result unchanged.
Imports System.Runtime.InteropServices

Public Class AdoceUtil

    <DllImport("coredll.dll")> _
        Public Shared Function CeMountDBVol( _
            ByRef pGUID As Guid, _
            ByVal lpszVol As String, _
            ByVal dwFlags As Int32) _
        As Int32
    End Function

    <DllImport("coredll.dll")> _
    Public Shared Function CeFlushDBVol(ByRef pGUID As Guid) As Int32
    End Function

    <DllImport("coredll.dll")> _
    Public Shared Function CeUnmountDBVol(ByRef pGUID As Guid) As Int32
    End Function

    ' Create and mount a database on a volume of the Windows CE-based 
    ' device or emulator.
    <DllImport("coredll.dll")> _
    Public Shared Function CeCreateDatabaseEx2( _
        ByRef pguid As Guid, _
        ByVal pInfo As CEDBASEINFOEX _
        ) As Int32
    End Function


    Public Shared ReadOnly CEDB_MAXDBASENAMELEN As Integer = 100
    Public Shared ReadOnly CEDB_MAXSORTORDER As Integer = 100


End Class
