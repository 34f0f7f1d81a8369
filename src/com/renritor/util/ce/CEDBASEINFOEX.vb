' Holds the database description that AdoceUtil.CeCreateDatabaseEx2 receives as its pInfo
' argument.
Namespace com.renritor.util.ce
Public Class CEDBASEINFOEX
	Public wVersion As Short
	Public dwFlags As Integer
	Public dwDbaseType As Integer
	Public dwNumRecords As Integer
	Public wNumSortOrder As Short
	Public dwSize As Integer
	Public ftLastModified As FILETIME
End Class
End Namespace
