' Keeps a news reader's servers, newsgroups, downloaded articles and locally saved articles in a
' SQL Server CE file, and turns rows into ServerItem, GroupItem, ArticleItem and SaveArticleItem
' objects. Each data method gets its connection from getConnection. That method hands out one
' shared connection and replaces it every 50th request, or once two minutes have passed since it
' was opened. Readers build SQL text, append any caller-supplied tail verbatim, bind values by
' position, read rows and then close the reader and command in Finally. Three commands (add
' article, add group, look up an article id) are built once, kept in shared fields and pointed at
' the current connection on every call. The tables and indexes are created only by createDb.
Imports System.Data.SqlServerCe
Imports System.Runtime.CompilerServices

''' <summary>
''' Shared data access over a single SQL Server CE connection. Most methods swallow SqlCeException
''' and report failure as False, 0, Nothing or a short or empty list rather than throwing. Every
''' method that uses the connection is synchronized, so one thread at a time runs them and no
''' thread renews the connection under another's command or reader.
''' </summary>
Public Class DBOper

    ''' <summary>
    ''' Column widths, used both in the CREATE TABLE text below and by code that checks, cuts or
    ''' pads values. addGroup skips group names longer than Group_Name_Len, addArticle cuts author
    ''' and message id, and getParentArticleId pads to Article_MessageId_Len. The schema only
    ''' changes for databases created after an edit, but the checks change at once.
    ''' </summary>
    Public Shared ReadOnly Server_Name_Len As Integer = 20
    Public Shared ReadOnly Server_Host_Len As Integer = 50
    Public Shared ReadOnly Server_Loginname_Len As Integer = 20
    Public Shared ReadOnly Server_Loginpasswd_Len As Integer = 20
    Public Shared ReadOnly Server_Email_Len As Integer = 40
    Public Shared ReadOnly Server_Nickname_Len As Integer = 40
    Public Shared ReadOnly Group_Name_Len As Integer = 80
    Public Shared ReadOnly Article_MessageId_Len As Integer = 100
    Public Shared ReadOnly Article_Author_Len As Integer = 60
    Public Shared ReadOnly Article_Subject_Len As Integer = 80
    Public Shared ReadOnly Groups_Len As Integer = 100
    ''' <summary>
    ''' Table names, matching the names spelled out in the CREATE statements and queries below.
    ''' </summary>
    Public Shared ReadOnly Table_Name_Server As String = "server"
    Public Shared ReadOnly Table_Name_Group As String = "newsgroup"
    Public Shared ReadOnly Table_Name_Article As String = "article"

    ''' <summary>
    ''' One row per news server; servername is unique. serverhost, loginname, loginpwd and email are
    ''' fixed-width nchar, so their values come back padded with spaces, which is why getServers
    ''' trims them. allowpost holds one character or null, and lastcheck may be null.
    ''' </summary>
    Public Shared ReadOnly CREATE_SERVER_SQL As String = "create table server(serverid int not null identity(1,1),servername nvarchar(" _
            & Server_Name_Len & ") not null unique,serverhost nchar(" _
            & Server_Host_Len & ") not null,serverport smallint not null,loginname nchar(" _
            & Server_Loginname_Len & ")," _
            & "loginpwd nchar(" & Server_Loginpasswd_Len & ")," _
            & "allowpost nchar(1), email nchar(" & Server_Email_Len & ") not null, nickname nvarchar(" _
            & Server_Nickname_Len & ") not null, signature ntext, lastcheck datetime)"
    ''' <summary>
    ''' One row per group per server. allowpost and subed hold 'y' or 'n'. maxsvrarticleid cannot be
    ''' null; addGroup and unsubGroup both set it to 0.
    ''' </summary>
    Public Shared ReadOnly CREATE_GROUP_SQL As String = "create table newsgroup(groupid int not null identity(1,1),serverid int not null," _
            & "groupname nvarchar(" & Group_Name_Len & ") not null," _
            & "lastactive datetime,allowpost nchar(1), subed nchar(1) not null, maxsvrarticleid int not null)"
    ''' <summary>
    ''' parentid cannot be null; callers that take it from getParentArticleId store 0 when no parent
    ''' was found. messageid is nchar(100), so stored ids are space-padded: lookups pad and readers
    ''' trim. body is nullable.
    ''' </summary>
    Public Shared ReadOnly CREATE_ARTICLE_SQL As String = "create table article(" _
            & "articleid int not null identity(1,1),serverId int not null, groupid int not null,parentid int not null," _
            & "messageid nchar(" & Article_MessageId_Len & ") not null, postdate datetime not null," _
            & " author nvarchar(" & Article_Author_Len & ") not null, subject nvarchar(" & Article_Subject_Len & ") not null, body ntext)"

    ''' <summary>
    ''' Rows written by addSaveArticle and read by getSaveArticle. groupname is sized by Groups_Len
    ''' (100), not Group_Name_Len (80). reference is sized like article.messageid, and status is a
    ''' single character.
    ''' </summary>
    Public Shared ReadOnly CREATE_SAVEARTICLE_SQL As String = "create table savearticle(savearticleid int not null identity(1,1),groupname nvarchar(" + Groups_Len.ToString() + ") not null, reference nchar(" + Article_MessageId_Len.ToString() + "), postdate datetime not null, subject nvarchar(" + Article_Subject_Len.ToString() + ") not null, body ntext, status nchar(1) not null, serverid int not null)"

    ''' <summary>
    ''' Indexes match the lookups made below: groups by serverid, groupname and subed, and articles
    ''' by groupid.
    ''' </summary>
    Public Shared ReadOnly INDEX_Group_Serverid_SQL As String = "create index serverid on newsgroup(serverid)"
    Public Shared ReadOnly INDEX_GROUP_GroupName_SQL As String = "create index groupname on newsgroup(groupname)"
    Public Shared ReadOnly INDEX_GROUP_Subed_SQL As String = "create index subed on newsgroup(subed)"
    Public Shared ReadOnly INDEX_Article_Groupid_SQL As String = "create index groupid on article(groupid)"
    ''' <summary>
    ''' Inserting a second article with the same message id fails, and addArticle then returns
    ''' False. addArticle cuts ids to 100 characters first, so two ids that share their first 100
    ''' characters collide.
    ''' </summary>
    Public Shared ReadOnly Unique_Artilce_Messageid_SQL As String = "create unique index messageid on article(messageid)"
    Public Shared ReadOnly Unique_Server_Name_SQL As String = "create unique index svrname on server(servername)"

    ''' <summary>
    ''' The single shared connection. Only getConnection creates, disposes or replaces it.
    ''' </summary>
    Private Shared newsConn As SqlCeConnection
    ''' <summary>
    ''' Counts calls to getConnection. With connReopenCount at 50, the 50th, 100th, 150th call and
    ''' so on each drop the connection and open a new one.
    ''' </summary>
    Private Shared getConnCount As Integer = 0
    Private Shared connReopenCount As Integer = 50
    ''' <summary>
    ''' Environment.TickCount in milliseconds when the connection was last opened; getConnection
    ''' compares it against 120000 (two minutes).
    ''' </summary>
    Private Shared lastConnectTime As Long
    ''' <summary>
    ''' Lock taken inside addArticle around building and using cmAddArticle.
    ''' </summary>
    Private Shared lockAddArticle As New Object
    ''' <summary>
    ''' Commands built once with their parameters but no connection. Each use assigns the current
    ''' connection first, because getConnection may have replaced the one they last held.
    ''' </summary>
    Private Shared cmAddArticle As SqlCeCommand
    Private Shared cmAddGroup As SqlCeCommand
    Private Shared cmGetArticleId As SqlCeCommand


    ''' <summary>
    ''' Returns one ServerItem per matching row. whereSql is appended with no space added, so it
    ''' must start with one, for example " where serverid = ?", with values bound to the ? marks in
    ''' order. On SqlCeException the rows read so far are returned, possibly none.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function getServers(ByVal whereSql As String, ByVal ParamArray values() As Object) As ArrayList
        ' The column order here fixes the ordinals read below: 0 serverid, 1 serverhost, 2
        ' servername, 3 serverport, up to 10 lastcheck.
        Dim sql As String = "select serverid, serverhost, servername, serverport,loginname,loginpwd,allowpost,email,nickname,signature,lastcheck from server"
        If (Not whereSql Is Nothing) Then
            sql += whereSql
        End If

        Dim servers As New ArrayList
        Dim cm As SqlCeCommand
        Dim dr As SqlCeDataReader

        Try
            cm = New SqlCeCommand(sql)
            addParameters(cm, values)
            cm.CommandType = CommandType.Text
            cm.Connection = getConnection()
            dr = cm.ExecuteReader(CommandBehavior.SingleResult)
            While dr.Read()
                Dim serverItem As New ServerItem
                serverItem.serverId = dr.GetInt32(0)
                ' serverhost comes back padded to 50 characters from nchar, so it is trimmed
                ' before it reaches Session.
                Dim svr As Session = New Session(dr.GetString(1).Trim)
                serverItem.session = svr
                serverItem.serverName = dr.GetString(2).Trim

                ' serverport is smallint, so it must be read with GetInt16; GetInt32 would not
                ' match the column type.
                svr.setPort(dr.GetInt16(3))

                If Not dr.IsDBNull(4) Then
                    svr.userName = dr.GetString(4).Trim
                End If

                If Not dr.IsDBNull(5) Then
                    svr.passwd = dr.GetString(5).Trim
                End If
                ' A null allowpost counts as allowed. Otherwise only the character 'y' allows
                ' posting, so 'n' or any other value gives False.
                If dr.IsDBNull(6) Then
                    svr.isPostingAllowed = True
                ElseIf "y" = CType(dr.GetChar(6), String) Then
                    svr.isPostingAllowed = True
                Else
                    svr.isPostingAllowed = False
                End If
                ' email and nickname are never null. addServer stores them with a trailing space,
                ' and Trim removes it here.
                serverItem.email = dr.GetString(7).Trim
                serverItem.userDisplayName = dr.GetString(8).Trim
                If Not dr.IsDBNull(9) Then
                    serverItem.signature = dr.GetString(9).Trim()
                End If
                If Not dr.IsDBNull(10) Then
                    serverItem.lastCheck = dr.GetDateTime(10)
                    ' A lastcheck at or before #12:00:00 AM# (DateTime.MinValue) is treated as no
                    ' value. Nothing for a DateTime is that same value.
                    If (serverItem.lastCheck <= #12:00:00 AM#) Then
                        serverItem.lastCheck = Nothing
                    End If
                End If
                servers.Add(serverItem)
            End While
        Catch ex As SqlCeException
        Finally
            ' dr is still Nothing when getConnection or ExecuteReader threw. Errors from Close are
            ' ignored so that Dispose and the command cleanup still run.
            If (Not dr Is Nothing) Then
                Try
                    dr.Close()
                Catch ex2 As Exception

                End Try
                dr.Dispose()
                dr = Nothing
            End If

            If (Not cm Is Nothing) Then
                cm.Dispose()
                cm = Nothing
            End If
        End Try

        Return servers
    End Function

    ''' <summary>
    ''' Inserts one server row. Host, name, port, email and nickname are written into the SQL as
    ''' literals with single quotes doubled, so O'Hare becomes 'O''Hare'. Signature, login name and
    ''' password are bound to the three ? marks. Returns False on SqlCeException, for example when
    ''' servername already exists.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function addServer(ByVal serverName As String, ByVal serverHost As String, ByVal port As Integer, ByVal loginName As String, ByVal loginPwd As String, ByVal email As String, ByVal nickname As String, ByVal signature As String) As Boolean
        Dim pass As Boolean = True
        ' The literals for email and nickname close with a space before the quote, so both are
        ' stored with one trailing space. getServers trims it on read.
        Dim sql As String = "insert into server(serverhost, servername, serverport,email,nickname,signature,loginname,loginpwd) values('" & Replace(serverHost, "'", "''") & "','" & Replace(serverName, "'", "''") & "'," & port & ",'" & Replace(email, "'", "''") & " ','" & Replace(nickname, "'", "''") & " ',?,?,?)"
        Dim cm As SqlCeCommand
        Try
            cm = New SqlCeCommand(sql, getConnection)
            cm.CommandType = CommandType.Text
            ' Parameters are added in the order of the ? marks (signature, loginname, loginpwd),
            ' because SQL Server CE binds them by position, not by name.
            Dim parasign As New SqlCeParameter("signature", SqlDbType.NText)
            Dim paraloginname As New SqlCeParameter("loginname", SqlDbType.NVarChar)
            Dim paraloginpwd As New SqlCeParameter("loginpwd", SqlDbType.NVarChar)
            cm.Parameters.Add(parasign)
            cm.Parameters.Add(paraloginname)
            cm.Parameters.Add(paraloginpwd)

            ' A Nothing or empty signature is stored as null, so getServers leaves
            ' serverItem.signature unset.
            If Not signature Is Nothing And Not "".Equals(signature) Then
                parasign.Value = signature
            Else
                parasign.Value = DBNull.Value
            End If
            ' A blank or Nothing login name or password is stored as null rather than as spaces.
            If Not Util.isBlankOrNull(loginName) Then
                paraloginname.Value = loginName
            Else
                paraloginname.Value = DBNull.Value
            End If

            If Not Util.isBlankOrNull(loginPwd) Then
                paraloginpwd.Value = loginPwd
            Else
                paraloginpwd.Value = DBNull.Value
            End If

            cm.Prepare()

            cm.ExecuteNonQuery()
        Catch ex As SqlCeException
            pass = False
        Finally
            cm.Dispose()
            cm = Nothing
        End Try
        Return pass
    End Function

    ''' <summary>
    ''' Deletes the server row, then its groups, then its articles, as three separate statements
    ''' with no transaction. If one statement throws, the later ones do not run, the earlier deletes
    ''' stay, and False is returned. Rows in savearticle are not touched.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function deleteServer(ByVal serverId As Integer) As Boolean
        Dim pass As Boolean = True
        Dim sql As String = "delete from server where serverid = " & serverId
        Dim sql1 As String = "delete from newsgroup where serverid = " & serverId
        Dim sql2 As String = "delete from article where serverid = " & serverId

        Try
            SqlCeUtil.exeNonQuery(sql, getConnection)
            SqlCeUtil.exeNonQuery(sql1, getConnection)
            SqlCeUtil.exeNonQuery(sql2, getConnection)
        Catch ex As SqlCeException
            pass = False
        End Try
        Return pass
    End Function

    ''' <summary>
    ''' Returns the serverid for an exact name match, or 0 when there is none or a SqlCeException
    ''' occurs. identity(1,1) starts at 1, so 0 never collides with a real id, and the unique name
    ''' means at most one row matches.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function getServerIdByName(ByVal serverName As String) As Integer
        Dim id As Integer = 0

        Dim sql As String = "select serverid from server where servername = '" & Replace(serverName, "'", "''") & "'"

        Dim dr As SqlCeDataReader
        Dim cm As SqlCeCommand

        Try
            cm = New SqlCeCommand(sql)
            cm.CommandType = CommandType.Text
            cm.Connection = getConnection()
            dr = cm.ExecuteReader(CommandBehavior.SingleResult)
            If dr.Read() Then
                If Not dr.IsDBNull(0) Then
                    id = dr.GetInt32(0)
                End If
            End If

        Catch ex As SqlCeException
        Finally
            If (Not dr Is Nothing) Then
                Try
                    dr.Close()
                Catch ex2 As Exception

                End Try
                dr.Dispose()
                dr = Nothing
            End If

            If (Not cm Is Nothing) Then
                cm.Dispose()
                cm = Nothing
            End If

        End Try

        Return id
    End Function

    ''' <summary>
    ''' Returns one GroupItem per matching row. whereSql and values follow the same rules as in
    ''' getServers. On SqlCeException the groups read so far are returned.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function getGroups(ByVal whereSql As String, ByVal ParamArray values() As Object) As ArrayList
        Dim groups As New ArrayList
        Dim sql As String = "select groupid, serverid, groupname, lastactive,allowpost,subed,maxsvrarticleid from newsgroup"
        If (Not whereSql Is Nothing) Then
            sql += whereSql
        End If
        Dim dr As SqlCeDataReader
        Dim cm As SqlCeCommand

        Try
            cm = New SqlCeCommand(sql)
            addParameters(cm, values)
            cm.CommandType = CommandType.Text
            cm.Connection = getConnection()
            dr = cm.ExecuteReader(CommandBehavior.SingleResult)
            While dr.Read()
                Dim group As New GroupItem
                group.groupId = dr.GetInt32(0)
                group.serverId = dr.GetInt32(1)
                group.groupName = dr.GetString(2).Trim()
                If (Not dr.IsDBNull(3)) Then
                    group.lastActive = dr.GetDateTime(3)
                    ' A lastactive at or before DateTime.MinValue is treated as no value, as
                    ' lastcheck is in getServers.
                    If (group.lastActive <= #12:00:00 AM#) Then
                        group.lastActive = Nothing
                    End If
                End If
                ' Only 'n' means false, so 'y' or any other stored character gives True. When the
                ' column is null, allowpost keeps its default value from GroupItem.
                If Not dr.IsDBNull(4) Then
                    If "n".Equals(dr.GetString(4).Trim) Then
                        group.allowpost = False
                    Else
                        group.allowpost = True
                    End If
                End If

                If Not dr.IsDBNull(5) Then
                    If "n".Equals(dr.GetString(5).Trim) Then
                        group.subed = False
                    Else
                        group.subed = True
                    End If
                End If

                ' maxsvrarticleid is declared not null, so it is read without an IsDBNull check.
                group.maxSvrArticleId = dr.GetInt32(6)
                groups.Add(group)
            End While

        Catch ex As SqlCeException
        Finally
            If (Not dr Is Nothing) Then
                Try
                    dr.Close()
                Catch ex2 As Exception

                End Try
                dr.Dispose()
                dr = Nothing
            End If

            If (Not cm Is Nothing) Then
                cm.Dispose()
                cm = Nothing
            End If
        End Try

        Return groups
    End Function

    ''' <summary>
    ''' Sets subed to 'y' or 'n' for the named group on one server. Any Exception, not only
    ''' SqlCeException, gives False. The result shows only whether an exception was thrown, not how
    ''' many rows changed.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function updateGroupSubed(ByVal serverId As Integer, ByVal groupName As String, ByVal newSubed As Boolean) As Boolean
        Dim sql As String
        If (newSubed) Then
            sql = "update newsgroup set subed = 'y' where serverid = " & serverId & " and groupname = '" & Replace(groupName, "'", "''") & "'"
        Else
            sql = "update newsgroup set subed = 'n' where serverid = " & serverId & " and groupname = '" & Replace(groupName, "'", "''") & "'"
        End If

        Dim result As Boolean = True
        Try
            SqlCeUtil.exeNonQuery(sql, getConnection)
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function updateGroupLastActive(ByVal lastActive As DateTime, ByVal groupId As Integer) As Boolean
        Dim sql As String
        ' Nothing (DateTime.MinValue) clears the column to null. Any other value is written as
        ' text from SqlCeUtil.getSqlTimeString.
        If (lastActive <> Nothing) Then
            sql = "update newsgroup set lastactive = '" + SqlCeUtil.getSqlTimeString(lastActive) + "' where groupid = " + groupId.ToString()
        Else
            sql = "update newsgroup set lastactive = null where groupid = " + groupId.ToString()
        End If

        Dim result As Boolean = True
        Try
            SqlCeUtil.exeNonQuery(sql, getConnection)
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Overwrites maxsvrarticleid for one group. This is the value getGroupMaxSvrArticleId reads
    ''' back, and the one addGroup and unsubGroup set to 0.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function updateGroupMaxSvrArticleId(ByVal maxSvrArticleId As Integer, ByVal groupId As Integer) As Boolean

        Dim sql As String = "update newsgroup set maxsvrarticleid = " & maxSvrArticleId & " where groupid = " & groupId

        Dim result As Boolean = True
        Try
            SqlCeUtil.exeNonQuery(sql, getConnection)
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Inserts a group as unsubscribed ('n') with maxsvrarticleid 0. Existing rows are not checked
    ''' and groupname has no unique index, so calling it twice adds two rows; that is why
    ''' getOneGroup returns a list.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function addGroup(ByVal groupName As String, ByVal allowPost As Boolean, ByVal serverId As Integer) As Boolean
        Dim pass As Boolean = True
        ' Both checks run before any database work and both return True. For example, an
        ' 81-character name returns True and no row is inserted.
        If (groupName Is Nothing OrElse groupName.Length > Group_Name_Len) Then
            Return pass
        End If
        ' The command is built only on the first call. Later calls reuse it and only change its
        ' connection and parameter values.
        If (cmAddGroup Is Nothing) Then
            Dim sql As String = "insert into newsgroup(serverid,groupname,allowpost,subed,maxsvrarticleid) values(?,?,?,?,?)"
            Try
                cmAddGroup = New SqlCeCommand(sql)
                cmAddGroup.CommandType = CommandType.Text
                Dim paraServerId As New SqlCeParameter("serverid", SqlDbType.Int)
                Dim paraGroupName As New SqlCeParameter("groupname", SqlDbType.NVarChar)
                Dim paraAllowPost As New SqlCeParameter("allowpost", SqlDbType.NChar)
                Dim paraSubed As New SqlCeParameter("subed", SqlDbType.NChar)
                Dim paraMaxSvrArticleId As New SqlCeParameter("maxsvrarticleid", SqlDbType.Int)
                cmAddGroup.Parameters.Add(paraServerId)
                cmAddGroup.Parameters.Add(paraGroupName)
                cmAddGroup.Parameters.Add(paraAllowPost)
                cmAddGroup.Parameters.Add(paraSubed)
                cmAddGroup.Parameters.Add(paraMaxSvrArticleId)
            Catch ex As SqlCeException
                Return False
            End Try
        End If

        Try
            cmAddGroup.Connection = getConnection()
            cmAddGroup.Parameters(0).Value = serverId
            cmAddGroup.Parameters(1).Value = groupName
            If allowPost Then
                ' allowpost and subed are nchar(1), so they are bound as Char values 'y' or 'n'.
                cmAddGroup.Parameters(2).Value = "y"c
            Else
                cmAddGroup.Parameters(2).Value = "n"c
            End If
            ' A new group always starts unsubscribed with counter 0; subGroup or updateGroup
            ' changes that later.
            cmAddGroup.Parameters(3).Value = "n"c
            cmAddGroup.Parameters(4).Value = 0

            cmAddGroup.Prepare()
            cmAddGroup.ExecuteNonQuery()
        Catch ex As SqlCeException
            pass = False
        End Try
        Return pass
    End Function

    ''' <summary>
    ''' Writes one character into groupgeted for the server. Any exception gives False.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function updateServerGroupGeted(ByVal groupGeted As Char, ByVal serverId As Integer) As Boolean
        Dim sql As String = "update server set groupgeted = '" & groupGeted & "' where serverid = " & serverId
        Dim result As Boolean = True
        Try
            SqlCeUtil.exeNonQuery(sql, getConnection)
            result = True
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Rewrites every column of a server except lastcheck, which is written only when lastCheck is
    ''' not Nothing. Passing Nothing keeps the stored value rather than clearing it. Unlike
    ''' addServer, email and nickname are written with no trailing space. Returns False on
    ''' SqlCeException.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function updateServer(ByVal serverId As Integer, ByVal serverName As String, ByVal serverHost As String, ByVal port As Integer, ByVal loginName As String, ByVal loginPwd As String, ByVal email As String, ByVal nickname As String, ByVal signature As String, ByVal lastCheck As DateTime) As Boolean
        Dim pass As Boolean = True
        ' The three ? marks come first in the text. Parameters are added below in the same order
        ' because binding is by position.
        Dim sql As String = "update server set signature=?,loginname=?,loginpwd=?"
        If (lastCheck <> Nothing) Then
            sql += ",lastcheck='" + SqlCeUtil.getSqlTimeString(lastCheck) + "'"
        End If
        sql += ",servername='" & Replace(serverName, "'", "''") & "'"
        sql += ",serverhost='" & Replace(serverHost, "'", "''") & "'"
        sql += ",serverport=" & port
        sql += ",email='" & Replace(email, "'", "''") & "'"
        sql += ",nickname='" & Replace(nickname, "'", "''") & "'"
        sql += " where serverid = " & serverId

        Dim cm As SqlCeCommand

        Try
            cm = New SqlCeCommand(sql, getConnection)
            cm.CommandType = CommandType.Text
            Dim parasign As New SqlCeParameter("signature", SqlDbType.NText)
            Dim paraloginname As New SqlCeParameter("loginname", SqlDbType.NVarChar)
            Dim paraloginpwd As New SqlCeParameter("loginpwd", SqlDbType.NVarChar)
            If Not signature Is Nothing And Not "".Equals(signature) Then
                parasign.Value = signature
            Else
                parasign.Value = DBNull.Value
            End If
            If Not Util.isBlankOrNull(loginName) Then
                paraloginname.Value = loginName
            Else
                paraloginname.Value = DBNull.Value
            End If

            If Not Util.isBlankOrNull(loginPwd) Then
                paraloginpwd.Value = loginPwd
            Else
                paraloginpwd.Value = DBNull.Value
            End If

            cm.Parameters.Add(parasign)
            cm.Parameters.Add(paraloginname)
            cm.Parameters.Add(paraloginpwd)

            cm.Prepare()
            cm.ExecuteNonQuery()
        Catch ex As SqlCeException
            pass = False
        Finally
            cm.Dispose()
            cm = Nothing
        End Try
        Return pass
    End Function

    ''' <summary>
    ''' Finds the articleid whose message id equals reference, and returns 0 when there is none or a
    ''' SqlCeException occurs. Callers can store that 0 directly as parentid. The cached command is
    ''' not disposed here, because later calls reuse it.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function getParentArticleId(ByVal reference As String) As Integer
        Dim id As Integer = 0

        If cmGetArticleId Is Nothing Then
            Try
                Dim sql As String = "select articleid from article where " _
                                & "messageid = ?"
                cmGetArticleId = New SqlCeCommand(sql)
                cmGetArticleId.CommandType = CommandType.Text
                Dim paraMessageId As New SqlCeParameter("messageid", SqlDbType.NVarChar)
                cmGetArticleId.Parameters.Add(paraMessageId)
            Catch ex As SqlCeException
                Return 0
            End Try
        End If

        Dim dr As SqlCeDataReader

        Try
            ' Pads reference with spaces to the nchar(100) width of messageid; for example, a
            ' 40-character id gets 60 spaces. A reference longer than Article_MessageId_Len makes
            ' the count negative, and Space then throws ArgumentException, which this method does
            ' not catch.
            cmGetArticleId.Parameters(0).Value = reference + Space(Article_MessageId_Len - reference.Length)
            cmGetArticleId.Connection = getConnection()
            dr = cmGetArticleId.ExecuteReader(CommandBehavior.SingleResult)
            If dr.Read() Then
                id = dr.GetInt32(0)
            End If

        Catch ex As SqlCeException
        Finally
            If (Not dr Is Nothing) Then
                Try
                    dr.Close()
                Catch ex2 As Exception

                End Try
                dr.Dispose()
                dr = Nothing
            End If
        End Try

        Return id
    End Function

    ''' <summary>
    ''' Returns article headers without bodies; getBodyFromArticle reads the body separately. The
    ''' SQL already ends with a space, and where is appended only when it is not blank, so either "
    ''' where ..." or "where ..." works. On SqlCeException the articles read so far are returned.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function getArticles(ByVal where As String, ByVal ParamArray values() As Object) As ArrayList
        Dim articles As New ArrayList

        Dim sql As String = "select articleid,parentid,postdate,author,subject,messageid,groupid from article "
        If (Not Util.isBlankOrNull(where)) Then
            sql += where
        End If

        Dim cm As SqlCeCommand
        Dim dr As SqlCeDataReader

        Try
            cm = New SqlCeCommand(sql)
            addParameters(cm, values)
            cm.Connection = getConnection()
            cm.CommandType = CommandType.Text
            dr = cm.ExecuteReader(CommandBehavior.SingleResult)

            While dr.Read()
                Dim article As New ArticleItem
                article.articleId = dr.GetInt32(0)
                article.parentId = dr.GetInt32(1)
                article.postDate = dr.GetDateTime(2)
                ' author is stored in the item's from field. messageid is nchar and padded, so it
                ' is trimmed like author and subject.
                article.from = dr.GetString(3).Trim
                article.subject = dr.GetString(4).Trim
                article.messageId = dr.GetString(5).Trim()
                article.groupId = dr.GetInt32(6)
                articles.Add(article)
            End While
        Catch ex As SqlCeException
        Finally
            If (Not dr Is Nothing) Then
                Try
                    dr.Close()
                Catch ex2 As Exception

                End Try
                dr.Dispose()
                dr = Nothing
            End If

            If (Not cm Is Nothing) Then
                cm.Dispose()
                cm = Nothing
            End If
        End Try

        Return articles

    End Function

    ''' <summary>
    ''' Returns the trimmed body, or Nothing when the row is missing, the body is null, or a
    ''' SqlCeException occurs. Trim also removes any leading or trailing whitespace that was part of
    ''' the stored body.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function getBodyFromArticle(ByVal articleId As Integer) As String
        Dim body As String

        Dim sql As String = "select body from article where articleid = " & articleId
        Dim cm As SqlCeCommand
        Dim dr As SqlCeDataReader

        Try
            cm = New SqlCeCommand(sql)
            cm.Connection = getConnection()
            cm.CommandType = CommandType.Text
            dr = cm.ExecuteReader(CommandBehavior.SingleResult)

            If dr.Read() Then
                If Not dr.IsDBNull(0) Then
                    body = dr.GetString(0).Trim()
                End If
            End If

        Catch ex As SqlCeException
        Finally
            If (Not dr Is Nothing) Then
                Try
                    dr.Close()
                Catch ex2 As Exception

                End Try
                dr.Dispose()
                dr = Nothing
            End If

            If (Not cm Is Nothing) Then
                cm.Dispose()
                cm = Nothing
            End If
        End Try

        Return body
    End Function

    ''' <summary>
    ''' Deletes the group's articles first, then marks the group unsubscribed and resets
    ''' maxsvrarticleid to 0. The two statements run without a transaction. If the delete throws,
    ''' the update does not run, the group stays subscribed, and False is returned.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function unsubGroup(ByVal groupId As Integer) As Boolean
        Dim pass As Boolean = True
        Dim sqlarticle As String = "delete from article where groupid = " & groupId
        Dim sqlgroup As String = "update newsgroup set maxsvrarticleid=0,subed = 'n' where groupId = " & groupId
        Try
            SqlCeUtil.exeNonQuery(sqlarticle, getConnection)
            SqlCeUtil.exeNonQuery(sqlgroup, getConnection)
        Catch ex As SqlCeException
            pass = False
        End Try
        Return pass
    End Function

    ''' <summary>
    ''' Returns count(*) for tableName with an optional where tail appended after a space. Both
    ''' strings go into the SQL as given. Returns 0 on SqlCeException or when no row is read.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function getCount(ByVal tableName As String, ByVal where As String) As Integer
        Dim sql As String = "select count(*) from " + tableName + " "
        If (Not Util.isBlankOrNull(where)) Then
            sql = sql + where
        End If

        Dim cm As SqlCeCommand
        Dim dr As SqlCeDataReader

        Dim result As Integer = 0
        Try
            cm = New SqlCeCommand(sql)
            cm.Connection = getConnection()
            cm.CommandType = CommandType.Text
            dr = cm.ExecuteReader(CommandBehavior.SingleResult)
            If dr.Read() Then
                result = dr.GetInt32(0)
            End If
        Catch ex As SqlCeException
        Finally
            If (Not dr Is Nothing) Then
                Try
                    dr.Close()
                Catch ex2 As Exception

                End Try
                dr.Dispose()
                dr = Nothing
            End If

            If (Not cm Is Nothing) Then
                cm.Dispose()
                cm = Nothing
            End If
        End Try

        Return result
    End Function


    ''' <summary>
    ''' Inserts one article and returns False on SqlCeException, for example for a duplicate message
    ''' id. author and messageId are passed ByRef, so the cut applied here is also seen by the
    ''' caller. For example, a 75-character author leaves the caller's variable holding its first 60
    ''' characters.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function addArticle(ByRef messageId As String, ByRef body As String, ByRef author As String, ByRef groupId As Integer, ByRef postDate As DateTime, ByRef parentId As Integer, ByRef serverId As Integer, ByRef subject As String) As Boolean
        Dim pass As Boolean = True

        ' Only author and message id are cut to their column widths; subject and body are passed
        ' on as they are.
        If (Not Util.isBlankOrNull(author) AndAlso author.Length > Article_Author_Len) Then
            author = author.Substring(0, Article_Author_Len)
        End If
        If (Not Util.isBlankOrNull(messageId) AndAlso messageId.Length > Article_MessageId_Len) Then
            messageId = messageId.Substring(0, Article_MessageId_Len)
        End If

        Dim sql As String = "insert into article(serverid,groupid,parentid,messageid,postdate,author,subject,body) values(?,?,?,?,?,?,?,?)"

        ' Taken inside a method that is already synchronized. Returning from inside the SyncLock
        ' releases it.
        SyncLock lockAddArticle
            If cmAddArticle Is Nothing Then
                Try
                    cmAddArticle = New SqlCeCommand(sql)
                    cmAddArticle.CommandType = CommandType.Text
                    Dim paraServerId As New SqlCeParameter("serverid", SqlDbType.Int)
                    Dim paraGroupId As New SqlCeParameter("groupid", SqlDbType.Int)
                    Dim paraParentId As New SqlCeParameter("parentid", SqlDbType.Int)
                    Dim paraMessageId As New SqlCeParameter("messageid", SqlDbType.NVarChar)
                    Dim paraPostDate As New SqlCeParameter("postdate", SqlDbType.DateTime)
                    Dim paraAuthor As New SqlCeParameter("author", SqlDbType.NVarChar)
                    Dim paraSubject As New SqlCeParameter("subject", SqlDbType.NVarChar)
                    Dim paraBody As New SqlCeParameter("body", SqlDbType.NText)
                    cmAddArticle.Parameters.Add(paraServerId)
                    cmAddArticle.Parameters.Add(paraGroupId)
                    cmAddArticle.Parameters.Add(paraParentId)
                    cmAddArticle.Parameters.Add(paraMessageId)
                    cmAddArticle.Parameters.Add(paraPostDate)
                    cmAddArticle.Parameters.Add(paraAuthor)
                    cmAddArticle.Parameters.Add(paraSubject)
                    cmAddArticle.Parameters.Add(paraBody)
                Catch ex As SqlCeException
                    Return False
                End Try
            End If

            Try
                cmAddArticle.Connection = getConnection()
                cmAddArticle.Parameters(0).Value = serverId
                cmAddArticle.Parameters(1).Value = groupId
                cmAddArticle.Parameters(2).Value = parentId
                ' A blank message id is bound as null. messageid is declared not null, so such an
                ' insert throws and the method returns False.
                If Util.isBlankOrNull(messageId) Then
                    cmAddArticle.Parameters(3).Value = DBNull.Value
                Else
                    cmAddArticle.Parameters(3).Value = messageId
                End If

                cmAddArticle.Parameters(4).Value = postDate
                cmAddArticle.Parameters(5).Value = author
                cmAddArticle.Parameters(6).Value = subject

                ' A blank or Nothing body is stored as null. getBodyFromArticle then returns
                ' Nothing and updateArticleBody can fill it in later.
                If Util.isBlankOrNull(body) Then
                    cmAddArticle.Parameters(7).Value = DBNull.Value
                Else
                    cmAddArticle.Parameters(7).Value = body
                End If

                cmAddArticle.Prepare()

                cmAddArticle.ExecuteNonQuery()
            Catch ex As SqlCeException
                pass = False
            End Try
        End SyncLock

        Return pass
    End Function

    ''' <summary>
    ''' Creates the database file at dbFile, then creates the four tables and then their indexes;
    ''' indexes must come after the tables they refer to. The DDL runs over getConnection, which
    ''' opens Helper.getStoragePath() combined with Constant.dbFileName, so the tables land in that
    ''' file. The first SqlCeException, such as from an existing file, stops the remaining steps
    ''' with no error reported.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Public Shared Sub createDb(ByVal dbFile As String)
        Try
            Dim en As New SqlCeEngine("Data Source = " & dbFile)
            en.CreateDatabase()

            SqlCeUtil.exeNonQuery(CREATE_SERVER_SQL, getConnection)

            SqlCeUtil.exeNonQuery(CREATE_GROUP_SQL, getConnection)

            SqlCeUtil.exeNonQuery(CREATE_ARTICLE_SQL, getConnection)

            SqlCeUtil.exeNonQuery(CREATE_SAVEARTICLE_SQL, getConnection)

            SqlCeUtil.exeNonQuery(Unique_Server_Name_SQL, getConnection)

            SqlCeUtil.exeNonQuery(INDEX_Group_Serverid_SQL, getConnection)

            SqlCeUtil.exeNonQuery(INDEX_GROUP_GroupName_SQL, getConnection)

            SqlCeUtil.exeNonQuery(INDEX_GROUP_Subed_SQL, getConnection)

            SqlCeUtil.exeNonQuery(INDEX_Article_Groupid_SQL, getConnection)

            SqlCeUtil.exeNonQuery(Unique_Artilce_Messageid_SQL, getConnection)

        Catch ex As SqlCeException
        End Try

    End Sub

    ''' <summary>
    ''' Returns the shared open connection and replaces it when needed. The counter is raised first.
    ''' A connection that exists is dropped on each 50th call, or when more than 120000 ms have
    ''' passed since the last open. A missing, closed or broken connection falls through the empty
    ''' branches to a new Open. Open errors reach the caller, and most callers catch them as
    ''' SqlCeException.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function getConnection() As SqlCeConnection
        getConnCount += 1
        If Not newsConn Is Nothing Then
            ' For example, a connection opened at tick 1000 is replaced on the first call after
            ' tick 121000, even if the call count is not a multiple of 50.
            If ((getConnCount Mod connReopenCount = 0) OrElse Environment.TickCount - lastConnectTime > 120000) Then
                newsConn.Dispose()
                newsConn = Nothing
            End If
        End If

        If (newsConn) Is Nothing Then

        ElseIf newsConn.State = ConnectionState.Closed Then

        ElseIf newsConn.State <> ConnectionState.Broken Then
            Return newsConn
        End If
        newsConn = New SqlCeConnection()
        newsConn.ConnectionString = "Data Source = " & System.IO.Path.Combine(Helper.getStoragePath(), Constant.dbFileName)
        newsConn.Open()
        lastConnectTime = Environment.TickCount
        Return newsConn
    End Function

    ''' <summary>
    ''' Deletes the articles matched by whereSql, which is appended after "delete from article " and
    ''' so needs its own where keyword. Nothing returns True without running anything. False is
    ''' returned on SqlCeException.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function deleteArticle(ByVal whereSql As String) As Boolean
        Dim pass As Boolean = True
        If (whereSql Is Nothing) Then
            Return True
        End If

        Dim sql As String
        Try
            sql = "delete from article " + whereSql
            SqlCeUtil.exeNonQuery(sql, getConnection())
        Catch ex As SqlCeException
            pass = False
        End Try

        Return pass
    End Function

    ''' <summary>
    ''' Inserts one savearticle row, binding values in the order of the column list in the SQL
    ''' (groupname, postdate, serverid, status, subject, reference, body), which differs from the
    ''' table's order. A blank reference or body is stored as null. Returns False on SqlCeException.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function addSaveArticle(ByVal reference As String, ByVal body As String, ByVal groupName As String, ByVal postdate As DateTime, ByVal subject As String, ByVal status As Char, ByVal serverId As Integer) As Boolean
        Dim pass As Boolean = True
        Dim sql As String = "insert into savearticle(groupname, postdate,serverid,status,subject,reference,body)  values(?,?,?,?,?,?,?)"
        Dim cm As SqlCeCommand

        Try
            cm = New SqlCeCommand(sql, getConnection)
            cm.CommandType = CommandType.Text
            Dim paragroupname As New SqlCeParameter("groupname", SqlDbType.NVarChar)
            Dim parapostdate As New SqlCeParameter("postdate", SqlDbType.DateTime)
            Dim paraserverid As New SqlCeParameter("serverid", SqlDbType.Int)
            Dim parastatus As New SqlCeParameter("status", SqlDbType.NChar)
            Dim parasubject As New SqlCeParameter("subject", SqlDbType.NVarChar)
            Dim parareference As New SqlCeParameter("reference", SqlDbType.NVarChar)
            Dim parabody As New SqlCeParameter("body", SqlDbType.NText)
            cm.Parameters.Add(paragroupname)
            cm.Parameters.Add(parapostdate)
            cm.Parameters.Add(paraserverid)
            cm.Parameters.Add(parastatus)
            cm.Parameters.Add(parasubject)
            cm.Parameters.Add(parareference)
            cm.Parameters.Add(parabody)
            cm.Parameters(0).Value = groupName
            cm.Parameters(1).Value = postdate
            cm.Parameters(2).Value = serverId
            cm.Parameters(3).Value = status
            cm.Parameters(4).Value = subject
            If Util.isBlankOrNull(reference) Then
                cm.Parameters(5).Value = DBNull.Value
            Else
                cm.Parameters(5).Value = reference
            End If

            If Util.isBlankOrNull(body) Then
                cm.Parameters(6).Value = DBNull.Value
            Else
                cm.Parameters(6).Value = body
            End If
            cm.Prepare()
            cm.ExecuteNonQuery()
        Catch ex As SqlCeException
            pass = False
        Finally
            cm.Dispose()
            cm = Nothing
        End Try

        Return pass
    End Function

    ''' <summary>
    ''' Deletes one savearticle row by id and returns False on SqlCeException.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function deleteSaveArticle(ByVal saveArticleId As Integer) As Boolean
        Dim pass As Boolean = True
        Dim sql As String
        Try
            sql = "delete from savearticle where savearticleid = " & saveArticleId
            SqlCeUtil.exeNonQuery(sql, getConnection)
        Catch ex As SqlCeException
            pass = False
        End Try
        Return pass
    End Function

    ''' <summary>
    ''' Returns one SaveArticleItem per matching row. whereSql is appended after a trailing space,
    ''' and values bind to the ? marks. On SqlCeException the items read so far are returned.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function getSaveArticle(ByVal whereSql As String, ByVal ParamArray values() As Object) As ArrayList
        Dim sql As String = "select savearticleid,postdate,subject,reference,groupname,body,status from savearticle "
        If (Not whereSql Is Nothing) Then
            sql += whereSql
        End If

        Dim list As New ArrayList
        Dim cm As SqlCeCommand
        Dim dr As SqlCeDataReader

        Try
            cm = New SqlCeCommand(sql)
            addParameters(cm, values)
            cm.Connection = getConnection()
            cm.CommandType = CommandType.Text
            dr = cm.ExecuteReader(CommandBehavior.SingleResult)

            While dr.Read()
                Dim item As New SaveArticleItem
                item.saveArticleId = dr.GetInt32(0)
                item.postDate = dr.GetDateTime(1)
                item.subject = dr.GetString(2).Trim
                If Not dr.IsDBNull(3) Then
                    item.reference = dr.GetString(3).Trim
                End If
                ' groupname is nvarchar, which is not padded, so it is used without Trim.
                ' reference is nchar(100) and is trimmed above.
                item.groupName = dr.GetString(4)
                If Not dr.IsDBNull(5) Then
                    item.body = dr.GetString(5).Trim
                End If
                ' status is a one-character column. CType of that one-character string to Char
                ' gives the character itself, for example "s" becomes 's'.
                item.status = CType(dr.GetString(6).Trim, Char)
                list.Add(item)
            End While
        Catch ex As SqlCeException
        Finally
            If (Not dr Is Nothing) Then
                Try
                    dr.Close()
                Catch ex2 As Exception

                End Try
                dr.Dispose()
                dr = Nothing
            End If

            If (Not cm Is Nothing) Then
                cm.Dispose()
                cm = Nothing
            End If
        End Try

        Return list
    End Function

    ''' <summary>
    ''' Always rewrites postdate, status and groupname, as three statements. subject and body are
    ''' rewritten only when they are not blank, so a blank value keeps the stored one. Nothing runs
    ''' in a transaction, so an exception partway leaves the earlier updates in place. Any Exception
    ''' gives False.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function updateSaveArticle(ByVal saveArticleId As Integer, ByRef body As String, ByVal postdate As DateTime, ByVal subject As String, ByVal status As Char, ByVal groupname As String) As Boolean
        Dim result As Boolean = True

        Dim sqlPostdate As String = "update savearticle set postdate = '" & SqlCeUtil.getSqlTimeString(postdate) & "' where saveArticleId = " & saveArticleId
        Dim sqlStatus As String = "update savearticle set status = '" & status & "' where saveArticleId = " & saveArticleId
        Dim sqlGroupName As String = "update savearticle set groupname = '" & Replace(groupname, "'", "''") & "' where saveArticleId = " & saveArticleId

        Try
            SqlCeUtil.exeNonQuery(sqlPostdate, getConnection)
            SqlCeUtil.exeNonQuery(sqlStatus, getConnection)
            SqlCeUtil.exeNonQuery(sqlGroupName, getConnection)

            If Not Util.isBlankOrNull(subject) Then
                Dim sqlSubject As String = "update savearticle set subject = ? where saveArticleId = " & saveArticleId

                Dim cmSub As SqlCeCommand = New SqlCeCommand(sqlSubject, getConnection())
                Dim paraSub As SqlCeParameter = New SqlCeParameter("subject", SqlDbType.NText)
                cmSub.Parameters.Add(paraSub)
                cmSub.Parameters(0).Value = subject
                cmSub.Prepare()
                cmSub.ExecuteNonQuery()
                cmSub.Dispose()
            End If

            If Not Util.isBlankOrNull(body) Then
                Dim sqlBody As String = "update savearticle set body = ? where saveArticleId = " & saveArticleId

                Dim cmBody As SqlCeCommand = New SqlCeCommand(sqlBody, getConnection())
                Dim paraBody As SqlCeParameter = New SqlCeParameter("body", SqlDbType.NText)
                cmBody.Parameters.Add(paraBody)
                cmBody.Parameters(0).Value = body
                cmBody.Prepare()
                cmBody.ExecuteNonQuery()
                cmBody.Dispose()
            End If
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Rewrites maxsvrarticleid, groupname, subed and allowpost for the row with groupId.
    ''' lastactive is written only when lastActive is not Nothing, so it cannot be cleared here;
    ''' updateGroupLastActive with Nothing does that. Returns False on SqlCeException.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function updateGroup(ByVal serverId As Integer, ByVal groupName As String, ByVal lastActive As DateTime, ByVal allowPost As Boolean, ByVal subed As Boolean, ByVal groupId As Integer, ByVal maxSvrArticleId As Integer) As Boolean
        Dim result As Boolean = True

        Dim sql As String = "update newsgroup set maxsvrarticleid = " + maxSvrArticleId.ToString() + ",groupname='" + Replace(groupName, "'", "''") + "'"
        If (lastActive <> Nothing) Then
            sql += ",lastactive='" + SqlCeUtil.getSqlTimeString(lastActive) + "'"
        End If
        If subed Then
            sql += ",subed='y'"
        Else
            sql += ",subed='n'"
        End If
        If allowPost Then
            sql += ",allowpost='y'"
        Else
            sql += ",allowpost='n'"
        End If

        sql += " where groupid = " + groupId.ToString()

        Try
            SqlCeUtil.exeNonQuery(sql, getConnection)
        Catch ex As SqlCeException
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns the unsubscribed groups of one server, with only groupId and groupName filled in. On
    ''' SqlCeException the groups read so far are returned.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function getUnsubGroups(ByVal serverId As Integer) As ArrayList
        Dim groups As New ArrayList
        Dim sql As String = "select groupid, groupname from newsgroup where serverid = " & serverId & " and subed = 'n'"
        Dim dr As SqlCeDataReader
        Dim cm As SqlCeCommand

        Try
            cm = New SqlCeCommand(sql)
            cm.CommandType = CommandType.Text
            cm.Connection = getConnection()
            dr = cm.ExecuteReader(CommandBehavior.SingleResult)
            While dr.Read()
                Dim group As New GroupItem
                group.groupId = dr.GetInt32(0)
                group.groupName = dr.GetString(1).Trim()
                groups.Add(group)
            End While
        Catch ex As SqlCeException
        Finally
            If (Not dr Is Nothing) Then
                Try
                    dr.Close()
                Catch ex2 As Exception

                End Try
                dr.Dispose()
                dr = Nothing
            End If

            If (Not cm Is Nothing) Then
                cm.Dispose()
                cm = Nothing
            End If
        End Try
        Return groups
    End Function

    ''' <summary>
    ''' Returns the stored counter for one group. It returns 0 when the group does not exist or a
    ''' SqlCeException occurs, which is the same value a newly added or unsubscribed group holds.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function getGroupMaxSvrArticleId(ByVal groupId As Integer) As Integer
        Dim sql As String = "select maxsvrarticleid from newsgroup where groupid = " & groupId
        Dim id As Integer = 0
        Dim dr As SqlCeDataReader
        Dim cm As SqlCeCommand

        Try
            cm = New SqlCeCommand(sql)
            cm.Connection = getConnection()
            cm.CommandType = CommandType.Text
            dr = cm.ExecuteReader(CommandBehavior.SingleResult)
            If dr.Read() Then
                If Not dr.IsDBNull(0) Then
                    id = dr.GetInt32(0)
                End If
            End If

        Catch ex As SqlCeException
        Finally
            If (Not dr Is Nothing) Then
                Try
                    dr.Close()
                Catch ex2 As Exception

                End Try
                dr.Dispose()
                dr = Nothing
            End If

            If (Not cm Is Nothing) Then
                cm.Dispose()
                cm = Nothing
            End If

        End Try
        Return id
    End Function

    ''' <summary>
    ''' Sets the body of one article. A blank or Nothing body changes nothing and still returns
    ''' True. Any Exception gives False.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function updateArticleBody(ByVal articleId As Integer, ByRef body As String) As Boolean
        Dim result As Boolean = True

        Dim sql As String = "update article set body = ? where articleid = " + articleId.ToString()

        Try
            If Not Util.isBlankOrNull(body) Then
                Dim cm As SqlCeCommand = New SqlCeCommand(sql, getConnection())
                Dim para As SqlCeParameter = New SqlCeParameter("body", SqlDbType.NText)
                cm.Parameters.Add(para)
                cm.Parameters(0).Value = body
                cm.Prepare()
                cm.ExecuteNonQuery()
                cm.Dispose()
            End If

        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Maps each message id in a group to its articleid. Keys are read untrimmed from nchar(100),
    ''' so each is padded with spaces to 100 characters. Lookups must pad the same way
    ''' getParentArticleId does; a 5-character id is found only with 95 spaces appended. The unique
    ''' index on messageid keeps keys distinct, so Add does not meet a duplicate.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Shared Function getMessageid_Articleid_Hash(ByVal groupId As Integer) As Hashtable
        Dim hash As New Hashtable()
        Dim sql As String = "select articleid, messageid from article where groupid = " + groupId.ToString()
        Dim cm As SqlCeCommand
        Dim dr As SqlCeDataReader

        Try
            cm = New SqlCeCommand(sql)
            cm.CommandType = CommandType.Text
            cm.Connection = getConnection()
            dr = cm.ExecuteReader(CommandBehavior.SingleResult)
            While dr.Read()
                Dim articleId As Integer = dr.GetInt32(0)
                Dim messageId As String = dr.GetString(1)
                hash.Add(messageId, articleId)
            End While

        Catch ex As SqlCeException
        Finally
            If (Not dr Is Nothing) Then
                Try
                    dr.Close()
                Catch ex2 As Exception

                End Try
                dr.Dispose()
                dr = Nothing
            End If

            If (Not cm Is Nothing) Then
                cm.Dispose()
                cm = Nothing
            End If
        End Try

        Return hash
    End Function

    ''' <summary>
    ''' Binds each value to the next ? of the command, in order.
    ''' </summary>
    Private Shared Sub addParameters(ByVal cm As SqlCeCommand, ByVal values() As Object)
        ' Parameters are named p0, p1 and so on, but binding is by position, so only their order
        ' matters. An empty ParamArray adds none, which fits SQL with no ? marks.
        For i As Integer = 0 To values.Length - 1
            Dim para As New SqlCeParameter("p" & i, SqlDbType.Variant)
            para.Value = values(i)
            cm.Parameters.Add(para)
        Next
    End Sub

    ''' <summary>
    ''' The groups of that name on that server.
    ''' </summary>
    Shared Function getOneGroup(ByVal groupName As String, ByVal serverId As Integer) As ArrayList
        ' This method is not synchronized itself, but it runs entirely inside getGroups, which is.
        Return getGroups(" where serverid = ? and groupname = ?", serverId, groupName)
    End Function

    ''' <summary>
    ''' Subscribes the group. The newsgroup table has no column for a sync state, so syncState is
    ''' not stored.
    ''' </summary>
    Shared Function subGroup(ByVal serverId As Integer, ByVal groupName As String, ByVal syncState As Byte) As Boolean
        ' Only sets subed to 'y'. maxsvrarticleid stays at whatever value it had, which is 0 after
        ' addGroup or unsubGroup.
        Return updateGroupSubed(serverId, groupName, True)
    End Function
End Class
