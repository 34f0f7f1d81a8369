' Saves and restores an object's public fields as lines of name=value text, using reflection.
' Serialize writes one line for each public field whose value is not Nothing. Deserialize reads
' lines until the end of the stream and assigns each value to the field with the same name. Only
' Int32, Boolean and String fields are converted back, so a round trip keeps fields of those three
' types only.
Imports System.Reflection
Namespace com.renritor.util
Public Class Serializer
    Public Shared Sub Serialize(ByRef valueObj As Object, ByRef tw As System.IO.StreamWriter)
        Dim field As FieldInfo
        Dim fields() As FieldInfo = valueObj.GetType.GetFields
        For Each field In fields
            If field.IsPublic Then
                Dim valueF As Object = field.GetValue(valueObj)
                If Not valueF Is Nothing Then
                    ' Values are written without escaping, and the reader splits each line at its
                    ' first '='.
                    tw.WriteLine(field.Name & "=" & CType(valueF, String))
                End If
            End If
        Next
    End Sub

    Public Shared Sub Deserialize(ByRef valueObj As Object, ByRef tr As System.IO.StreamReader)
        Dim field As FieldInfo
        Dim fields() As FieldInfo = valueObj.GetType.GetFields
        Dim s As String
        Dim index As Integer
        While True
            s = tr.ReadLine
            If s Is Nothing Then
                Exit While
            End If
            ' Only the first '=' separates name from value, so "host=a=b" sets host to "a=b";
            ' lines that contain no '=' are skipped.
            index = s.IndexOf("=")
            If index >= 0 Then
                Dim fname As String = s.Substring(0, index)
                Dim fval As String = s.Substring(index + 1)
                For Each field In fields
                    If field.Name.Equals(fname) Then
                        ' Fields are matched by short type name; names with no matching field and
                        ' fields of any other type are ignored, and a non-numeric value for an
                        ' Int32 field throws and ends the read.
                        If field.FieldType.Name.Equals("Int32") Then
                            field.SetValue(valueObj, CType(fval, Integer))
                        ElseIf field.FieldType.Name.Equals("Boolean") Then
                            field.SetValue(valueObj, CType(fval, Boolean))
                        ElseIf field.FieldType.Name.Equals("String") Then
                            field.SetValue(valueObj, fval)
                        End If
                    End If
                Next
            End If
        End While
    End Sub
End Class
End Namespace
