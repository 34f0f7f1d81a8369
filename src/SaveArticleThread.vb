' Stores one article through DBOper.addArticle off the calling thread. In the first way, the
' eight-value constructor copies the fields and work starts a new thread that runs the
' parameterless save on them. In the second way, a SaveArticleArg is passed to save(state), whose
' Object parameter fits the WaitCallback shape. The empty constructor suits that second use, where
' the fields stay unused.
Imports System.Threading

Public Class SaveArticleThread
    Dim messageId As String
    Dim body As String
    Dim author As String
    Dim groupId As Integer
    Dim headerdate As Date
    Dim parentId As Integer
    Dim serverId As Integer
    Dim subject As String

    ''' <summary>
    ''' The fields keep the values as they were at construction, whatever the caller later assigns
    ''' to its own variables.
    ''' </summary>
    Public Sub New(ByRef messageId As String, ByRef body As String, ByRef author As String, ByRef groupId As Integer, ByRef headerdate As Date, ByRef parentId As Integer, ByRef serverId As Integer, ByRef subject As String)
        Me.messageId = messageId
        Me.body = body
        Me.author = author
        Me.groupId = groupId
        Me.headerdate = headerdate
        Me.parentId = parentId
        Me.serverId = serverId
        Me.subject = subject
    End Sub

    Public Sub New()
    End Sub

    Public Sub work()
        ' A separate thread is started on each call, and work returns at once without waiting for
        ' the save to finish.
        Dim t As New Thread(New ThreadStart(AddressOf save))
        t.Start()
    End Sub

    Private Sub save()
        DBOper.addArticle(messageId, body, author, groupId, headerdate, parentId, serverId, subject)
    End Sub

    Public Sub save(ByVal state As Object)
        ' Nothing, or any object other than a SaveArticleArg, is ignored without any error.
        If Not state Is Nothing AndAlso TypeOf state Is SaveArticleArg Then
            Dim arg As SaveArticleArg = CType(state, SaveArticleArg)
            DBOper.addArticle(arg.messageId, arg.body, arg.author, arg.groupId, arg.headerdate, arg.parentId, arg.serverId, arg.subject)
        End If
    End Sub
End Class

''' <summary>
''' Carries the eight article values as one object so they can travel through the single state
''' argument of save(state).
''' </summary>
Public Class SaveArticleArg
    Public messageId As String
    Public body As String
    Public author As String
    Public groupId As Integer
    Public headerdate As Date
    Public parentId As Integer
    Public serverId As Integer
    Public subject As String
    Public Sub New(ByRef messageId As String, ByRef body As String, ByRef author As String, ByRef groupId As Integer, ByRef headerdate As Date, ByRef parentId As Integer, ByRef serverId As Integer, ByRef subject As String)
        Me.messageId = messageId
        Me.body = body
        Me.author = author
        Me.groupId = groupId
        Me.headerdate = headerdate
        Me.parentId = parentId
        Me.serverId = serverId
        Me.subject = subject
    End Sub
End Class
