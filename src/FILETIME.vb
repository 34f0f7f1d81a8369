''' <summary>
''' Empty class that serves only as the type of CEDBASEINFOEX.ftLastModified.
''' </summary>
Public Class FILETIME

End Class
