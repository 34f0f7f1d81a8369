' Holds one newsgroup's name, article-number range, estimated size and posting flag, each filled
' in by parsing a server line. buildFromGroupResponse takes the counts from a GROUP status line
' and leaves the name alone. buildFromNewGroupsResponse sets the name, range and posting flag from
' an active-list line. CompareTo orders groups by name, which lets collections of them be sorted.
Imports System.Text.RegularExpressions
Imports Constant = TalmeZo.Constant
Imports Errs = TalmeZo.Errs


Public Class Group
    Implements IComparable

    ''' <summary>
    ''' A value of -1 in the number fields means none is known, both before parsing and for an empty
    ''' group.
    ''' </summary>
    Private name As String = "none"
    Private lastMessageID As Integer = -1
    Private firstMessageID As Integer = -1
    Private postingAllowed As Boolean = False
    Private estimatedCount As Integer = -1


    Public Sub buildFromGroupResponse(ByVal response As String)

        ' Fields are split on single spaces: '211 1234 3000 4233 misc.test' gives count 1234,
        ' first 3000 and last 4233, and the name is not stored.
        Dim parsedGroup() As String = New Regex(" ").Split(response)
        Dim groupName As String = parsedGroup(0)

        'see RFC977 section 2.4.1 for GROUP command
        '   response:   211 est first last group
        '   0    211 return code
        '   1    est (estimated number of articles in the group)
        '   2    first (the lowest numbered article in the group)
        '   3    last (the highest numbered article in the group)
        '   4    group (the name of the newsgroup)

        estimatedCount = CInt(parsedGroup(1))
        firstMessageID = CInt(parsedGroup(2))
        lastMessageID = CInt(parsedGroup(3))

    End Sub

    Public Sub buildFromNewGroupsResponse(ByVal response As String)

        ' Expects 'name last first flag', for example 'misc.test 4233 3000 y'; fewer than four
        ' fields, or a count that is not numeric, throws.
        Dim groupData() As String = New Regex(" ").Split(response)

        name = groupData(0)
        lastMessageID = CInt(groupData(1))
        firstMessageID = CInt(groupData(2))

        ' Last below first, as in 'x 2999 3000 n', marks an empty group, so both bounds become -1.
        If lastMessageID < firstMessageID Then
            lastMessageID = -1
            firstMessageID = -1
        End If

        ' Only a lowercase 'y' enables posting; any other flag means no.
        If groupData(3) = "y" Then
            postingAllowed = True
        Else
            postingAllowed = False
        End If
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

        ' A non-Group argument gives -1, placing this group before it; groups compare by
        ' String.CompareTo on their names, which is culture-sensitive.
        If Not (TypeOf obj Is Group) Then
            Return -1
        Else
            Dim g As Group
            g = CType(obj, Group)
            Return name.CompareTo(g.getName())

        End If

    End Function

    Public Function getEstimatedCount() As Integer
        getEstimatedCount = estimatedCount
    End Function

    Public Function getFirstMessageID() As Integer
        getFirstMessageID = firstMessageID
    End Function

    Public Function getLastMessageID() As Integer
        getLastMessageID = lastMessageID
    End Function

    Public Function getName() As String
        getName = name
    End Function

    Public Function getPostingAllowed() As Boolean
        getPostingAllowed = postingAllowed
    End Function

    Public Sub setAllowPosting(ByVal open As Boolean)
        postingAllowed = open
    End Sub

    Public Sub setEstimatedCount(ByVal count As Integer)
        estimatedCount = count
    End Sub

    Public Sub setFirstMessageID(ByVal id As Integer)
        firstMessageID = id
    End Sub

    Public Sub setLastMessageID(ByVal id As Integer)
        lastMessageID = id
    End Sub

    Public Sub setName(ByVal name As String)
        Me.name = name
    End Sub

    Public Overrides Function ToString() As String
        ToString = name
    End Function

End Class
