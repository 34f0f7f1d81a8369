' Collects helpers for a Windows CE forms program: CoreDll bindings, date and text parsing, text
' box input filtering, search matching and TreeView navigation. getUpNode and getDownNode move one
' row through the outline, ignoring expansion, using getMinJuniorNode and the three-argument
' getDownNode to descend or climb. GetMousePosition reads the last stylus point, which
' selectNodeAfterTap hit-tests against the tree through SendMessage.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO

Public Class Util

    Public Declare Function GetMouseMovePoints Lib "coredll.dll" (ByVal point() As System.Drawing.Point, _
                                          ByVal nBufPoints As Integer, _
                                          ByRef pnPointsRetrieved As Integer) As Boolean

    Public Declare Function CreateProcess Lib "CoreDll.dll" (ByVal imageName As String, _
                                          ByVal cmdLine As String, _
                                          ByVal lpProcessAttributes As IntPtr, _
                                          ByVal lpThreadAttributes As IntPtr, _
                                          ByVal boolInheritHandles As Integer, _
                                          ByVal dwCreationFlags As Integer, _
                                          ByVal lpEnvironment As IntPtr, _
                                          ByVal lpszCurrentDir As IntPtr, _
                                          ByVal si As Byte(), _
                                          ByVal pi As ProcessInfo) As Integer

    Public Declare Function GetCursorPos Lib "CoreDll.dll" (ByRef pt As Drawing.Point) As Boolean

    Public Declare Function WaitForSingleObject Lib "CoreDll.dll" (ByVal Handle As IntPtr, _
    ByVal Wait As Integer) As Integer

    Public Declare Function GetCapture Lib "CoreDll.dll" () As IntPtr

    Public Declare Function GetLastError Lib "CoreDll.dll" () As Integer

    Public Declare Function SendMessage Lib "CoreDll.dll" (ByVal Handle As IntPtr, ByVal msg As Integer, ByVal wParam As Boolean, ByRef rc As Drawing.Rectangle) As IntPtr

    Public Declare Function SendMessage Lib "CoreDll.dll" (ByVal Handle As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr

    ''' <summary>
    ''' Overload used by selectNodeAfterTap so the hit-test can write flags and hItem back into the
    ''' structure.
    ''' </summary>
    Public Declare Function SendMessage Lib "CoreDll.dll" (ByVal Handle As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByRef tthi As TVHITTESTINFO) As IntPtr

    Public Declare Function CloseHandle Lib "CoreDll.dll" (ByVal Handle As IntPtr) As Integer

    ''' <summary>
    ''' CodeBase names the running executable; GetDirectoryName drops the file name, e.g. \Program
    ''' Files\App\App.exe gives \Program Files\App.
    ''' </summary>
    Public Shared Function getFullAppPath() As String
        Dim codeBase As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
        Dim path As String = System.IO.Path.GetDirectoryName(codeBase)
        Return path
    End Function

    Public Shared Function getTimeString(ByRef dt As DateTime) As String
        Return dt.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    ''' <summary>
    ''' Accepts 4 or 6 dot-separated parts, each of which must survive Val then CStr unchanged; a
    ''' part "00" fails because it becomes "0", and an empty part from ".." fails the same way.
    ''' </summary>
    Public Shared Function isIPAddress(ByVal str As String) As Boolean
        If str IsNot Nothing And Not "".Equals(str) Then
            Dim strs() As String = New Regex("\.").Split(str)
            If strs.Length = 4 Or strs.Length = 6 Then
                Dim i As Integer
                For i = 0 To strs.Length - 1
                    If Not (strs(i) = CStr(Val(strs(i)))) Then
                        Return False
                    End If
                Next
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the default DateTime for blank input; otherwise tries DateTime.Parse and then each
    ''' RFC 822-style pattern in turn, returning the first that parses.
    ''' </summary>
    Public Shared Function getNewsDateTime(ByVal str As String) As DateTime
        If isBlankOrNull(str) Then
            Return Nothing
        End If
        Dim dt As DateTime
        Try
            Return DateTime.Parse(str)
        Catch ex As Exception

        End Try
        Try
            ' 'PST' is matched as literal text, eight hours behind UTC. The two-digit day form is
            ' tried before the one-digit form below.
            dt = DateTime.ParseExact(str, "ddd, dd MMM yyyy HH\:mm\:ss 'PST'", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            ' ParseExact gives a time of unspecified kind, which ToLocalTime treats as UTC, so the
            ' eight hours are added first to reach UTC.
            Return dt.AddHours(8).ToLocalTime()
        Catch ex As Exception

        End Try
        Try
            dt = DateTime.ParseExact(str, "ddd, d MMM yyyy HH\:mm\:ss 'PST'", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Return dt.AddHours(8).ToLocalTime()
        Catch ex As Exception

        End Try

        Try
            ' zzz needs an offset with a colon; the prefix "ddd, dd MMM yyyy HH:mm:ss +hh" is 29
            ' characters, so inserting at 29 turns +hhmm into +hh:mm.
            Dim tmp As String = str.Insert(29, ":")
            dt = DateTime.ParseExact(tmp, "ddd, dd MMM yyyy HH\:mm\:ss zzz", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Return dt.ToLocalTime()
        Catch ex As Exception

        End Try
        Try
            ' A one-digit day shortens the prefix by one, so the colon goes at 28; a shorter
            ' string makes Insert throw, which the Catch absorbs.
            Dim tmp As String = str.Insert(28, ":")
            dt = DateTime.ParseExact(tmp, "ddd, d MMM yyyy HH\:mm\:ss zzz", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Return dt.ToLocalTime()
        Catch ex As Exception

        End Try

        Try
            dt = DateTime.ParseExact(str, "dd MMM yyyy HH\:mm\:ss zzz", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Return dt.ToLocalTime()
        Catch ex As Exception

        End Try
        Try
            dt = DateTime.ParseExact(str, "d MMM yyyy HH\:mm\:ss zzz", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Return dt.ToLocalTime()
        Catch ex As Exception

        End Try
        ' dt is only assigned by a ParseExact that also returns, so reaching here gives the
        ' default DateTime, the same value as the blank case.
        Return dt
    End Function

    ''' <summary>
    ''' Whitespace is not blank: " " gives False; "".Equals(Nothing) is False, so evaluating both
    ''' sides of Or does not throw.
    ''' </summary>
    Public Shared Function isBlankOrNull(ByVal str As String) As Boolean
        Return str Is Nothing Or "".Equals(str)
    End Function

    ''' <summary>
    ''' For KeyPress handlers: setting Handled drops each key except digits and Backspace, so the
    ''' TextBox never receives it.
    ''' </summary>
    Public Shared Sub handleOnlyDigital(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Not Char.IsDigit(e.KeyChar) And e.KeyChar <> Chr(Keys.Back) Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' i holds the last accepted number; when the text stops parsing, the box is reset to it with
    ''' the caret at the end, e.g. i = 12 and text "12a" restores "12".
    ''' </summary>
    Public Shared Sub handleOnlyDigitalText(ByRef i As Integer, ByRef tb As System.Windows.Forms.TextBox)
        Dim s As String = tb.Text
        If Not s Is Nothing And Not "".Equals(s) Then
            Try
                i = CInt(s)
            Catch ex As Exception
                tb.Text = i.ToString()
                tb.SelectionStart = tb.Text.Length
            End Try
        Else
            i = 0
        End If
    End Sub

    ''' <summary>
    ''' searchStr is used as a regular expression, so . or * keep their pattern meaning; whole-word
    ''' mode needs whitespace on both sides, so a word at the start or end of src does not match.
    ''' </summary>
    Public Shared Function matched(ByVal src As String, ByVal searchStr As String, ByVal isMatchCase As Boolean, ByVal isWholeWordOnly As Boolean) As Boolean
        Dim result As Boolean = False
        If Not isBlankOrNull(src) And Not isBlankOrNull(searchStr) Then
            Dim reg As String = Nothing
            If isWholeWordOnly Then
                reg = "\s" + searchStr + "\s"
            Else
                reg = searchStr
            End If
            If isMatchCase Then
                result = Regex.IsMatch(src, reg)
            Else
                result = Regex.IsMatch(src, reg, RegexOptions.IgnoreCase)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the row above node: the parent for a first child, Nothing for the first root,
    ''' otherwise the deepest last descendant of the previous sibling.
    ''' </summary>
    Public Shared Function getUpNode(ByVal node As TreeNode) As TreeNode
        Dim tree As TreeView = node.TreeView
        Dim ParentNode As TreeNode = node.Parent
        If node.Index = 0 Then
            Return ParentNode
        ElseIf ParentNode Is Nothing Then
            Return getMinJuniorNode(tree.Nodes(node.Index - 1))
        Else
            Return getMinJuniorNode(ParentNode.Nodes(node.Index - 1))
        End If
    End Function

    ''' <summary>
    ''' Returns the row below node: its first child, else its next sibling, else the next sibling of
    ''' the nearest ancestor that has one, found by the overload; Nothing after the last row.
    ''' </summary>
    Public Shared Function getDownNode(ByVal node As TreeNode) As TreeNode
        Dim tree As TreeView = node.TreeView
        If Not node.Nodes Is Nothing AndAlso node.Nodes.Count > 0 Then
            Return node.Nodes(0)
        Else
            Dim ParentNode As TreeNode = node.Parent
            If ParentNode Is Nothing Then
                If tree.Nodes.Count <= node.Index + 1 Then
                    Return Nothing
                Else
                    Return tree.Nodes(node.Index + 1)
                End If
            Else
                If node.Index < ParentNode.Nodes.Count - 1 Then
                    Return ParentNode.Nodes(node.Index + 1)
                Else
                    Return getDownNode(ParentNode, node.Index + 1, tree)
                End If
            End If
        End If
    End Function

    Public Shared Function getTopNode(ByRef node As TreeNode) As TreeNode
        Dim ParentNode As TreeNode
        If Not node Is Nothing Then
            ParentNode = node
            Do While Not ParentNode.Parent Is Nothing
                ParentNode = ParentNode.Parent
            Loop
            Return ParentNode
        End If
    End Function

    ''' <summary>
    ''' Tries child nextIndex of parentNode, or of the roots when parentNode is Nothing; out of
    ''' range, it retries parentNode's next sibling one level up, so the last row climbs to the root
    ''' list and returns Nothing.
    ''' </summary>
    Public Shared Function getDownNode(ByVal parentNode As TreeNode, ByVal nextIndex As Integer, ByVal tree As TreeView) As TreeNode
        If parentNode Is Nothing Then
            If tree.Nodes.Count <= nextIndex Then
                Return Nothing
            Else
                Return tree.Nodes(nextIndex)
            End If
        Else
            If parentNode.Nodes Is Nothing OrElse parentNode.Nodes.Count <= nextIndex Then
                Return getDownNode(parentNode.Parent, parentNode.Index + 1, tree)
            Else
                Return parentNode.Nodes(nextIndex)
            End If
        End If
    End Function

    ''' <summary>
    ''' Descends through last children to the lowest last descendant; a leaf returns itself.
    ''' </summary>
    Public Shared Function getMinJuniorNode(ByVal node As TreeNode) As TreeNode
        If node.Nodes Is Nothing OrElse node.Nodes.Count = 0 Then
            Return node
        Else
            Return getMinJuniorNode(node.Nodes(node.Nodes.Count - 1))
        End If
    End Function

    ''' <summary>
    ''' Removes the characters : &lt; &gt; ? | " * \ / and keeps all other text as is.
    ''' </summary>
    Public Shared Function getValidPPCFileName(ByVal orginal As String) As String
        Dim result As String = orginal
        result = result.Replace(":", "")
        result = result.Replace("<", "")
        result = result.Replace(">", "")
        result = result.Replace("?", "")
        result = result.Replace("|", "")
        result = result.Replace(Chr(34), "")
        result = result.Replace("*", "")
        result = result.Replace("\", "")
        result = result.Replace("/", "")
        Return result
    End Function

    Public Shared Function getCurrentEncoding() As Encoding
        Return Encoding.GetEncoding(System.Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage)
    End Function

    ' tricky to match between (a, m) and (A, Z),(n, z) and (N, Z), digital and others
    Public Shared Function ROT13(ByVal orginal As String) As String
        If isBlankOrNull(orginal) Then
            Return orginal
        End If
        ' Letters a-m and A-M move 13 forward, n-z and N-Z 13 back, others stay, so applying it
        ' twice restores the input; e.g. "Hello1" gives "Uryyb1".
        Dim dst() As Char = orginal.ToCharArray()
        Dim i As Integer
        For i = 0 To dst.Length - 1
            If (dst(i) >= "a"c AndAlso dst(i) <= "m"c) OrElse (dst(i) >= "A"c AndAlso dst(i) <= "M"c) Then
                dst(i) = Chr(Asc(dst(i)) + 13)
            ElseIf (dst(i) >= "n"c AndAlso dst(i) <= "z"c) OrElse (dst(i) >= "N"c AndAlso dst(i) <= "Z"c) Then
                dst(i) = Chr(Asc(dst(i)) - 13)
            End If
        Next
        Return New String(dst)
    End Function

    Public Shared Function getHTMLColor(ByVal color As Long) As String
        ' Keeps the low 24 bits and prints six hex digits without reordering bytes, e.g.
        ' &H12345678 gives "#345678" and 255 gives "#0000FF".
        Dim tmp As Long = color And &HFFFFFFL
        Dim result As String = "#" + String.Format("{0:X6}", tmp)
        Return result
    End Function

    Public Shared Function GetMousePosition(ByRef pointIn As Point) As Boolean

        Dim success As Boolean = False

        ' NB The old fashioned way of allocating is a verbose way of solving the issue
        Dim pointBuf As Point()
        pointBuf = New Point(1) {}

        Dim points As Integer = 1
        Dim pointsRetrieved As Integer

        Try
            success = GetMouseMovePoints(pointBuf, points, pointsRetrieved)
        Catch ex As System.Exception
            ' Cannot find entry point
        End Try

        ' Divides each coordinate by 4 and CType rounds halves to even, e.g. 402 gives 100; if the
        ' call failed, pointBuf(0) is still 0,0 and False is returned.
        pointIn.X = CType(pointBuf(0).X / 4, Int32)
        pointIn.Y = CType(pointBuf(0).Y / 4, Int32)

        Return success

    End Function

    ' you need to give O.S. some time, if you change Selection immediately after tap, 
    ' it often make a mess.
    Public Shared Sub selectNodeAfterTap(ByRef tree As TreeView, ByRef hTree As IntPtr)
        ' Converts the last stylus point to tree client coordinates, hit-tests it with TVM_HITTEST
        ' and selects the item only when the tap landed on its label.
        Dim p As New Point()
        GetMousePosition(p)
        p = tree.PointToClient(p)
        Dim tvhti As New TVHITTESTINFO
        tvhti.pt = p
        SendMessage(hTree, TVMessage.TVM_HITTEST, IntPtr.Zero, tvhti)

        If (tvhti.flags And TVHT.TVHT_ONITEMLABEL) <> TVHT.TVHT_ONITEMLABEL Then
            Return
        End If
        ' NOTIFY only will be send when Style TVS_NOTIFY is set
        SendMessage(hTree, TVMessage.TVM_SELECTITEM, TVGN.TVGN_CARET, tvhti.hItem)
    End Sub

    ''' <summary>
    ''' &amp; is replaced first so the ampersands in entities added later are not escaped again;
    ''' e.g. a&lt;b gives a&amp;lt;b.
    ''' </summary>
    Public Shared Function htmlEscape(ByVal str As String) As String
        If Not isBlankOrNull(str) Then
            str = str.Replace("&", "&amp;")
            str = str.Replace("""", "&quot;")
            str = str.Replace("'", "&#39;")
            str = str.Replace("<", "&lt;")
            str = str.Replace(">", "&gt;")
        End If
        Return str
    End Function
End Class

''' <summary>
''' Fields follow the order hProcess, hThread, ProcessId, ThreadId, which CreateProcess fills
''' through its pi argument.
''' </summary>
Public Class ProcessInfo
    Public hProcess As IntPtr
    Public hThread As IntPtr
    Public ProcessId As Integer
    Public ThreadId As Integer
End Class
