' Declares an empty public class with no fields or methods.
Namespace com.renritor.util.ce
	Public Class SORTORDERSPECEX

	End Class
End Namespace
