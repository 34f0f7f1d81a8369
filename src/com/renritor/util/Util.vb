' Stateless shared helpers. They cover the program folder path, formatting dates and parsing them
' from several header styles, checks for dotted numeric addresses and digit-only text boxes, and
' regex search. They also move up and down through a TreeView in display order, look up the
' culture's ANSI encoding, apply ROT13, and build HTML colour strings and escaped text. Each
' result depends only on the arguments and the current culture.
Imports System.Text
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms.ImageList

Namespace com.renritor.util
Public Class Util

    Public Shared Function getFullAppPath() As String
        ' CodeBase is the path the assembly was loaded from; GetDirectoryName strips the file name
        ' and leaves its folder.
        Dim codeBase As String = [Assembly].GetExecutingAssembly().GetName().CodeBase
        Dim directory As String = Path.GetDirectoryName(codeBase)
        Return directory
    End Function

    Public Shared Function getTimeString(ByRef dt As DateTime) As String
        Return dt.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    Public Shared Function isIPAddress(ByVal str As String) As Boolean
        If Not (str Is Nothing) And Not ("".Equals(str)) Then
            Dim ss() As String = New Regex("\.").Split(str)
            If ss.Length = 4 Or ss.Length = 6 Then
                Dim i As Integer
                For i = 0 To ss.Length - 1
                    If ss(i) <> CType(Val(ss(i)), String) Then Return False
                Next
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Tries a series of date formats in order and returns the first that parses. Blank input and
    ''' input that matches none of them both return DateTime.MinValue.
    ''' </summary>
    Public Shared Function getPossibleDateTime(ByVal str As String) As DateTime
        Dim t As DateTime
        If isBlankOrNull(str) Then
            Return Nothing
        End If

        Try
            ' Culture-dependent parse; any failure drops through to the explicit formats below.
            t = DateTime.Parse(str)
            Return t
        Catch e As Exception
        End Try

        ' PST is eight hours behind UTC.
        Try
            t = DateTime.ParseExact(str, "ddd, dd MMM yyyy HH\:mm\:ss 'PST'", DateTimeFormatInfo.InvariantInfo)
            ' The parsed wall time is taken as PST, so adding 8 hours gives UTC; for example
            ' 10:00:00 PST becomes 18:00 before ToLocalTime converts it.
            t = t.AddHours(8).ToLocalTime()
            Return t
        Catch e As Exception
        End Try
        Try
            t = DateTime.ParseExact(str, "ddd, d MMM yyyy HH\:mm\:ss 'PST'", DateTimeFormatInfo.InvariantInfo)
            t = t.AddHours(8).ToLocalTime()
            Return t
        Catch e As Exception
        End Try

        Try
            ' A numeric offset such as "+0800" is turned into "+08:00" for zzz; in "ddd, dd MMM
            ' yyyy HH:mm:ss +0800", index 29 falls between "+08" and "00". Input shorter than 29
            ' characters throws and is skipped.
            Dim tmp As String = str.Insert(29, ":")
            t = DateTime.ParseExact(tmp, "ddd, dd MMM yyyy HH\:mm\:ss zzz", DateTimeFormatInfo.InvariantInfo)
            t = t.ToLocalTime()
            Return t
        Catch e As Exception
        End Try
        Try
            ' With a single-digit day the string is one character shorter, so the colon goes at
            ' index 28.
            Dim tmp As String = str.Insert(28, ":")
            t = DateTime.ParseExact(tmp, "ddd, d MMM yyyy HH\:mm\:ss zzz", DateTimeFormatInfo.InvariantInfo)
            t = t.ToLocalTime()
            Return t
        Catch e As Exception
        End Try
        Try
            t = DateTime.ParseExact(str, "dd MMM yyyy HH\:mm\:ss zzz", DateTimeFormatInfo.InvariantInfo)
            t = t.ToLocalTime()
            Return t
        Catch e As Exception
        End Try
        Try
            t = DateTime.ParseExact(str, "d MMM yyyy HH\:mm\:ss zzz", DateTimeFormatInfo.InvariantInfo)
            t = t.ToLocalTime()
            Return t
        Catch e As Exception
        End Try

        ' Reaching here means every attempt threw, so t still holds DateTime.MinValue.
        Return t
    End Function

    Public Shared Function isBlankOrNull(ByVal str As String) As Boolean
        ' Only Nothing and "" count as blank; a string made only of spaces does not.
        Return (str Is Nothing) Or "".Equals(str)
    End Function


    Public Shared Sub handleOnlyDigital(ByVal e As System.Windows.Forms.KeyPressEventArgs)

        ' Marks every key as handled except digits and backspace, and a KeyPress handler that does
        ' this suppresses those other keys.
        If (Not Char.IsDigit(e.KeyChar)) And Not (e.KeyChar = vbBack) Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' i is passed ByRef and keeps the last valid value. If the text fails to convert, the box is
    ''' reset to that value with the caret at the end: with i = 12 and text "12a", the box goes back
    ''' to "12". Empty text sets i to 0.
    ''' </summary>
    Public Shared Sub handleOnlyDigitalText(ByRef i As Integer, ByRef tb As TextBox)
        Dim str As String = tb.Text
        If Not (str Is Nothing) And Not ("".Equals(str)) Then
            Try
                i = CType(str, Integer)
            Catch e As Exception
                tb.Text = i.ToString()
                tb.SelectionStart = tb.Text.Length
            End Try
        Else
            i = 0
        End If
    End Sub


    ''' <summary>
    ''' searchStr is used as a regex pattern without escaping, so characters such as "." act as
    ''' regex symbols.
    ''' </summary>
    Public Shared Function matched(ByVal src As String, ByVal searchStr As String, ByVal isMatchCase As Boolean, ByVal isWholeWordOnly As Boolean) As Boolean
        Dim reg As String

        Dim found As Boolean = False
        If Not (isBlankOrNull(src)) And Not (isBlankOrNull(searchStr)) Then
            If isWholeWordOnly Then
                ' Whole-word mode needs whitespace on both sides, so a word at the very start or
                ' end of src does not match.
                reg = "\s" & searchStr & "\s"
            Else
                reg = searchStr
            End If
            If isMatchCase Then
                found = Regex.IsMatch(src, reg)
            Else
                found = Regex.IsMatch(src, reg, RegexOptions.IgnoreCase)
            End If
        End If
        Return found
    End Function

    ''' <summary>
    ''' Returns the node shown directly above, whether or not nodes are expanded. A first child
    ''' gives its parent, and a first root node gives Nothing. Otherwise the result is the deepest
    ''' last descendant of the previous sibling.
    ''' </summary>
    Public Shared Function getUpNode(ByVal node As TreeNode) As TreeNode

        Dim up As TreeNode
        Dim tree As TreeView = node.TreeView
        Dim parent As TreeNode = node.Parent
        If node.Index = 0 Then
            up = parent
        Else
            If parent Is Nothing Then
                up = getMinJuniorNode(tree.Nodes(node.Index - 1))
            Else
                up = getMinJuniorNode(parent.Nodes(node.Index - 1))
            End If
        End If
        Return up
    End Function
    ''' <summary>
    ''' Returns the node below in display order: the first child if there is one, otherwise the next
    ''' sibling. If there is no next sibling, the overload climbs the tree to find the next sibling
    ''' of an ancestor. After the last node the result is Nothing.
    ''' </summary>
    Public Shared Function getDownNode(ByVal node As TreeNode) As TreeNode
        Dim down As TreeNode
        Dim tree As TreeView = node.TreeView
        If Not (node.Nodes Is Nothing) AndAlso node.Nodes.Count > 0 Then
            down = node.Nodes(0)
        Else
            Dim parent As TreeNode = node.Parent
            If parent Is Nothing Then
                If tree.Nodes.Count <= node.Index + 1 Then
                    down = Nothing
                Else
                    down = tree.Nodes(node.Index + 1)
                End If
            Else
                If node.Index < parent.Nodes.Count - 1 Then
                    down = parent.Nodes(node.Index + 1)
                Else
                    down = getDownNode(parent, node.Index + 1, tree)
                End If
            End If
        End If
        Return down

    End Function

    ''' <summary>
    ''' Walks parent links up to the root node. For Nothing input the function's return value is
    ''' never set, so it returns Nothing.
    ''' </summary>
    Public Shared Function getTopNode(ByRef node As TreeNode) As TreeNode
        If Not (node Is Nothing) Then
            Dim ancestor As TreeNode = node
            Do Until ancestor.Parent Is Nothing
                ancestor = ancestor.Parent
            Loop
            getTopNode = ancestor
        End If
    End Function

    ''' <summary>
    ''' Looks for the child of parentNode at nextIndex. If there is none, it retries one level up
    ''' with the index just after parentNode. A parentNode of Nothing means the tree's root list.
    ''' For example, from the last grandchild under root 0 it climbs to root 1, or returns Nothing
    ''' if root 0 is the last root.
    ''' </summary>
    Public Shared Function getDownNode(ByVal parentNode As TreeNode, ByVal nextIndex As Integer, ByVal tree As TreeView) As TreeNode

        If parentNode Is Nothing Then
            If tree.Nodes.Count <= nextIndex Then
                getDownNode = Nothing
            Else
                getDownNode = tree.Nodes(nextIndex)
            End If
        Else
            If Not (parentNode.Nodes Is Nothing) AndAlso nextIndex < parentNode.Nodes.Count Then
                getDownNode = parentNode.Nodes(nextIndex)
            Else
                getDownNode = getDownNode(parentNode.Parent, parentNode.Index + 1, tree)
            End If
        End If
    End Function

    ''' <summary>
    ''' Follows last children down until it reaches a leaf, which is the last node shown within that
    ''' subtree.
    ''' </summary>
    Public Shared Function getMinJuniorNode(ByVal node As TreeNode) As TreeNode
        If node.Nodes Is Nothing OrElse node.Nodes.Count = 0 Then
            Return node
        Else
            Return getMinJuniorNode(node.Nodes(node.Nodes.Count - 1))
        End If
    End Function

    Public Shared Function getCurrentEncoding() As System.Text.Encoding
        ' Encoding for the current culture's ANSI code page.
        Return Encoding.GetEncoding(CultureInfo.CurrentCulture.TextInfo.ANSICodePage)
    End Function

    ''' <summary>
    ''' Rotates only ASCII letters and keeps their case: a–m move up 13 and n–z move down 13, so
    ''' "Hello" becomes "Uryyb". Applying it twice restores the text. Nothing and "" come back as
    ''' they are.
    ''' </summary>
    Public Shared Function ROT13(ByVal orginal As String) As String

        If isBlankOrNull(orginal) Then
            Return orginal
        End If
        Dim c() As Char = orginal.ToCharArray()
        Dim i As Integer
        For i = 0 To c.Length - 1
            If (c(i) >= "a"c) And (c(i) <= "m"c) Or (c(i) >= "A"c) And (c(i) <= "M"c) Then
                c(i) = Chr(Asc(c(i)) + 13)
            ElseIf (c(i) >= "n"c) And (c(i) <= "z"c) Or (c(i) >= "N"c) And (c(i) <= "Z"c) Then
                c(i) = Chr(Asc(c(i)) - 13)
            End If

        Next
        Return New String(c)

    End Function
    Public Shared Function getHTMLColor(ByVal color As Long) As String
        ' Keeps the low 24 bits and writes them as six uppercase hex digits: 255 gives "#0000FF",
        ' and 16777216 wraps to "#000000".
        Dim tempColor As Long = (color And 16777215)
        Return "#" & String.Format("{0:X6}", tempColor)
    End Function

    '#39
    Public Shared Function htmlEscape(ByVal str As String) As String
        ' Nothing and "" are returned unchanged.
        If Not isBlankOrNull(str) Then
            ' Ampersand goes first; escaping it later would turn the entities added below into
            ' "&amp;lt;" and so on.
            str = str.Replace("&", "&amp;")
            str = str.Replace("""", "&quot;")
            str = str.Replace("'", "&#39;")
            str = str.Replace("<", "&lt;")
            str = str.Replace(">", "&gt;")
        End If
        Return str
    End Function

End Class
End Namespace
