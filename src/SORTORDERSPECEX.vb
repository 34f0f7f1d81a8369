''' <summary>
''' Empty class declaring no fields or methods.
''' </summary>
Public Class SORTORDERSPECEX
End Class
