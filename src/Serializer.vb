''' <summary>
''' Saves and restores an object's public fields as text lines of the form name=value. Serialize
''' writes one line per public field whose value is not Nothing, converting it with CType to String,
''' so each such field must be convertible. Deserialize reads lines to the end of the stream and
''' assigns matching fields, so Int32, Boolean and String fields round-trip; e.g. an Integer field
''' count holding 5 is written as count=5 and read back with CInt.
''' </summary>
Public Class Serializer

    Public Shared Sub Serialize(ByRef valueObj As Object, ByRef tw As IO.StreamWriter)
        Dim myObjectType As Type = valueObj.GetType()
        Dim info() As System.Reflection.FieldInfo = myObjectType.GetFields()
        Dim myMem As System.Reflection.FieldInfo
        Dim o As Object
        For Each myMem In info
            If myMem.IsPublic Then
                o = myMem.GetValue(valueObj)
                If Not o Is Nothing Then
                    tw.WriteLine(myMem.Name + "=" + CType(o, String))
                End If
            End If
        Next
    End Sub

    Public Shared Sub Deserialize(ByRef valueObj As Object, ByRef tr As IO.StreamReader)
        Dim myObjectType As Type = valueObj.GetType()
        Dim info() As System.Reflection.FieldInfo = myObjectType.GetFields()
        Dim line As String
        Dim myMem As System.Reflection.FieldInfo
        Do While True
            line = tr.ReadLine()
            If line Is Nothing Then
                Exit Do
            End If
            ' Splits at the first "=", so a value may itself contain "="; lines without one,
            ' unknown names and other field types are skipped.
            Dim i As Integer = line.IndexOf("=")
            If i >= 0 Then
                Dim name As String = line.Substring(0, i)
                Dim value As String = line.Substring(i + 1)
                For Each myMem In info
                    If myMem.Name.Equals(name) Then
                        If myMem.FieldType.Name.Equals("Int32") Then
                            myMem.SetValue(valueObj, CInt(value))
                        ElseIf myMem.FieldType.Name.Equals("Boolean") Then
                            myMem.SetValue(valueObj, CBool(value))
                        ElseIf myMem.FieldType.Name.Equals("String") Then
                            myMem.SetValue(valueObj, value)
                        End If
                    End If
                Next
            End If
        Loop
    End Sub
End Class
