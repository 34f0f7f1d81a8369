' Declares an empty class, used only as the type of CEDBASEINFOEX.ftLastModified.
Namespace com.renritor.util.ce
	Public Class FILETIME

	End Class
End Namespace
