' Parses the header lines of a news article into a name-to-value table and keeps the raw line list
' beside it. setFromHeadResponse splits each field line at its first colon, joins folded
' continuation lines onto the last field, and stores pairs through addField. getParentMessageID
' and getGroups then split the References and Newsgroups values into arrays. clear, or passing
' clearOld, empties both the table and the raw list before a new parse.
Imports System.Collections
Imports System.Text.RegularExpressions
Imports Errs = TalmeZo.Errs
Imports Util = TalmeZo.Util
Imports Constant = TalmeZo.Constant

Public Class ArticleHeader

    ''' <summary>
    ''' Keys are field names spelled as sent, and Hashtable lookups are case-sensitive by default,
    ''' so 'Message-Id' from a server is not found under MESSAGE_ID.
    ''' </summary>
    Private fieldMap As New System.Collections.Hashtable
    Private uneditedHeader As System.Collections.ArrayList

    Public Shared ReadOnly [DATE] As String = "Date"
    Public Shared ReadOnly FROM As String = "From"
    Public Shared ReadOnly SUBJECT As String = "Subject"
    Public Shared ReadOnly MESSAGE_ID As String = "Message-ID"
    Public Shared ReadOnly PATH As String = "Path"
    Public Shared ReadOnly REFERENCES As String = "References"
    Private Shared ReadOnly NEWSGROUPS As String = "Newsgroups"

    Public Shared LINES As String = "Lines"

    Public Function addField(ByVal fieldName As String, ByVal value As String) As Integer
        Dim errorCode As Integer = Errs.OK
        Try
            If Not Util.isBlankOrNull(fieldName) AndAlso Not Util.isBlankOrNull(value) Then
                ' Hashtable.Add throws on a key already present and the empty Catch swallows it,
                ' so a repeated field keeps its first value and the caller still gets Errs.OK.
                fieldMap.Add(fieldName, value)
            End If
        Catch ex As Exception
        End Try
        Return errorCode
    End Function

    Public Sub clear()
        uneditedHeader = Nothing
        fieldMap.Clear()
    End Sub


    Public Function getAllFieldNames() As System.Collections.ICollection
        getAllFieldNames = fieldMap.Keys
    End Function


    Public Function getFieldValue(ByVal fieldName As String) As String
        getFieldValue = DirectCast(fieldMap.Item(fieldName), String)
    End Function


    Public Function getUneditedHeader() As ArrayList
        getUneditedHeader = uneditedHeader
    End Function


    Public Sub log(ByVal msg As String)
        System.Console.WriteLine(msg)
    End Sub

    Public Function removeField(ByVal fieldName As String) As Integer
        Dim errorCode As Integer = Errs.OK
        ' The value is read before removal because Hashtable.Remove is silent on a missing key; a
        ' Nothing value is the only sign that the field was absent.
        Dim tmpObject As Object = fieldMap.Item(fieldName)
        fieldMap.Remove(fieldName)
        If tmpObject Is Nothing Then
            errorCode = Errs.HEADER_FIELD_DOESNOT_EXIST
        End If
        removeField = errorCode
    End Function

    Public Function setFromHeadResponse(ByRef response As ArrayList, ByVal clearOld As Boolean) As Integer
        Dim errorCode As Integer = Errs.OK
        If (clearOld) Then clear()

        uneditedHeader = response

        Dim i As Integer
        Dim aLine As String

        Dim fieldName As String
        Dim fieldValue As String

        For i = 0 To response.Count - 1
            aLine = DirectCast(response.Item(i), String)
            If (Not Util.isBlankOrNull(aLine)) AndAlso (0 <> aLine.CompareTo(".")) Then
                ' A line starting with a space or a tab continues the previous field and is
                ' appended with its leading white space kept.
                If (aLine.StartsWith(" ") OrElse aLine.StartsWith(vbTab)) Then
                    fieldValue = getFieldValue(fieldName)
                    If (fieldValue <> Nothing) Then
                        fieldValue += aLine
                        fieldMap.Item(fieldName) = fieldValue
                    Else
                        ' Reached when the current field has no stored value, for example one that
                        ' addField skipped. Resetting the name makes following continuation lines
                        ' fail the same way until a new field line arrives.
                        fieldName = ""
                        aLine = ""
                        log("[Header] Parsing error! (multi-line)")
                    End If
                Else
                    Dim parsedLine() As String
                    ' Only the first piece is used, and the value is cut from the original line,
                    ' so colons inside the value survive: 'Subject: Re: a:b' gives the name
                    ' 'Subject' and, after LTrim, the value 'Re: a:b'.
                    parsedLine = New Regex(":").Split(aLine)
                    fieldName = parsedLine(0)
                    If (aLine.Length >= fieldName.Length + 1) Then
                        fieldValue = aLine.Substring(fieldName.Length + 1)
                        If (Not Util.isBlankOrNull(fieldValue)) Then
                            fieldValue = LTrim(fieldValue)
                        End If
                    Else
                        ' A line with no colon makes the whole line the name, with an empty value.
                        fieldValue = ""
                    End If
                    If (Not "" = fieldName) Then
                        errorCode = addField(fieldName, fieldValue)
                        If (Not Errs.OK = errorCode) Then
                            If (Errs.HEADER_FIELD_CHANGED = errorCode) Then
                                log("[Header] updating '" & fieldName & "'")
                                errorCode = Errs.OK
                            Else
                                log("[Header] Parsing error! (field line)")
                            End If
                        End If
                    End If
                End If
            End If
        Next

    End Function

    Public Function getParentMessageID() As String()
        Dim ref As String
        ref = DirectCast(fieldMap.Item(REFERENCES), String)
        Dim refArr As String()
        ' Splits on single spaces, so '<a> <b>' gives two ids; without a References field the
        ' result is Nothing.
        If ref IsNot Nothing Then refArr = New Regex(" ").Split(ref)
        Return refArr
    End Function

    Public Function getGroups() As String()
        Dim groupsStr As String
        groupsStr = DirectCast(fieldMap.Item(NEWSGROUPS), String)
        If Not groupsStr Is Nothing Then
            Dim groupsArray As String()
            groupsArray = New Regex(",").Split(groupsStr)
            Return groupsArray
        Else
            ' Returns a zero-length array, not Nothing, when the article names no groups; spaces
            ' after commas stay inside the names.
            Return New String(-1) {}
        End If

    End Function

End Class
