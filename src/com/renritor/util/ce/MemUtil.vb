' An empty class with no members in the Windows CE utility namespace.
Namespace com.renritor.util.ce
Public Class MemUtil

End Class
End Namespace
