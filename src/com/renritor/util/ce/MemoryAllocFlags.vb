' Allocation flags passed to CeCoreImport.LocalAllocCE as uFlags.
Namespace com.renritor.util.ce
	Public Enum MemoryAllocFlags
		MemoryAllocFlags_Fixed = &H0
		MemoryAllocFlags_ZeroInit = &H40
		''' <summary>
		''' LPtr equals Fixed Or ZeroInit, which is &amp;H40 because Fixed is zero.
		''' </summary>
		MemoryAllocFlags_LPtr = &H40
	End Enum
End Namespace
