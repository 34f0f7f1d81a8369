Imports System.Runtime.InteropServices

Namespace com.renritor.util.ce
''' <summary>
''' Holds only coredll.dll declarations for database volumes plus two limits. Every member is
''' Shared.
''' </summary>
Public Class AdoceUtil


	''' <summary>
	''' Mounts a database volume to which it was previously unmounted. Only Windows Mobile based device
	''' </summary>
	''' <param name="pGUID">volume identifier GUID returned by CeUnmountDBVol</param>
	''' <param name="lpszVol">null-terminated Unicode string containing the name to assign to the volume</param>
	''' <param name="dwFlags">must be zero</param>
	''' <returns>One of the CEDB_ERRORS values</returns>
	<DllImport("coredll.dll")> _
	Public Shared Function CeMountDBVol(ByRef pGUID As Guid, ByVal lpszVol As String, ByVal dwFlags As Integer) As Integer
	End Function
	''' <summary>
	''' Takes the same volume GUID as CeMountDBVol and CeUnmountDBVol. The Integer result goes
	''' straight back to the caller.
	''' </summary>
	<DllImport("coredll.dll")> _
	Public Shared Function CeFlushDBVol(ByRef pGUID As Guid) As Integer
	End Function
	<DllImport("coredll.dll")> _
	Public Shared Function CeUnmountDBVol(ByRef pGUID As Guid) As Integer
	End Function

	''' <summary>
	''' Creates a database with the specified information.
	''' Windows Mobile-based devices will not work with the MSDN version of this function.
	''' </summary>
	''' <param name="pguid">The object store database volume identifier GUID. This is only used with Windows Mobile-based devices.</param>
	''' <param name="pInfo">Pointer to a CEDBASEINFOEX structure.This structure has been modified for Windows Mobile devices - see the full definition of CEDBASEINFOEX in Windows Mobile. 
	''' The wVersion member of this structure must be set to 2. 
	''' It is not required to initialize the propid member in each of the SORTORDERSPEC structures in the AsortOrderSpecs array.. The function will automatically allocate the caller process heap any required memory.</param>
	''' <returns>CEOID of database created if the function succeeds.Otherwise, the return value is zero.
	''' Extended error information is available from CeGetLastError.
	''' See the Remarks section for a list of information about error codes with values less than 1000</returns>
	<DllImport("coredll.dll")> _
	Public Shared Function CeCreateDatabaseEx2(ByRef pguid As System.Guid, ByVal pInfo As CEDBASEINFOEX) As Integer
	End Function


	''' <summary>
	''' These are ReadOnly fields, not constants, and nothing in this class checks lengths or counts
	''' against them.
	''' </summary>
	Public Shared ReadOnly CEDB_MAXDBASENAMELEN As Integer = 100
	Public Shared ReadOnly CEDB_MAXSORTORDER As Integer = 100
End Class
End Namespace
