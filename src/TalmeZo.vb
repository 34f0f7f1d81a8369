''' <summary>
''' Holds the reader's fixed UI text, header field labels, file names and sort codes in Constant,
''' its user preferences in Config, and Windows CE native calls in WindowUtil. Config keeps a single
''' shared instance, built once with defaults and returned by instant(), so any caller that changes
''' a field changes it for every other caller. Config.sortBy takes one of Constant's sort codes, and
''' defaultSyncSetting takes a Group_SyncState value from define. WindowUtil calls straight into
''' coredll to find and minimize windows and to show or hide the on-screen input panel.
''' </summary>
Public Class Constant

    Public Shared ReadOnly closeDialogTitel As String = ""


    Public Shared ReadOnly Subject As String = "Subject"
    Public Shared ReadOnly From As String = "From"
    Public Shared ReadOnly PostDate As String = "Date"
    Public Shared ReadOnly Group As String = "Group"



    Public Shared ReadOnly NoSubject As String = "No Subject"
    Public Shared ReadOnly NoAuthor As String = "No Author"


    Public Shared ReadOnly Signature As String = "Signature"


    Public Shared ReadOnly Warning As String = "Warning"
    Public Shared ReadOnly Confirm As String = "Confirm"

    Public Shared ReadOnly Warning_Close_Without_Save As String = "Are you sure you want to exit without saving?"

    ''' <summary>
    ''' The vbCrLf splits this prompt into two lines when it is shown in a message box.
    ''' </summary>
    Public Shared ReadOnly Warning_Search_Body As String = "Are you sure you want to search article body?" & vbCrLf & "It will be a very slowly operation."

    Public Shared ReadOnly Warning_Article_Not_Save As String = " Are you sure you want to exit without saving?"

    Public Shared ReadOnly Warning_Delete_thread As String = "Are you sure you want to delete thread?"

    Public Shared ReadOnly Warning_Delete_Server As String = "Are you sure you want to delete this server?"

    Public Shared ReadOnly Confirm_Find_New_Newsgroup As String = "Find new group in server." & vbCrLf & "Do you want to subscribe?"

    Public Shared ReadOnly Connection_Error As String = "Connect is wrong"

    Public Shared ReadOnly Advertisement As String = "This article is posted by RenriTor Newsreatder from Pocket PC.View http://www.newsreader.example for detail."


    Public Shared ReadOnly ServerName_Need As String = "Server name is required."
    Public Shared ReadOnly ServerAddress_Need As String = "Server address is required."
    Public Shared ReadOnly Port_Need As String = "Port is required."
    Public Shared ReadOnly Email_Need As String = "Email is required."
    Public Shared ReadOnly Nickname_Need As String = "Nickname is required."
    Public Shared ReadOnly Subject_Need As String = "Subject is required."
    Public Shared ReadOnly Groupname_Need As String = "Group name is required."
    Public Shared ReadOnly Search_Not_Found As String = "No article is found "

    Public Shared ReadOnly Port_Number As String = "Port must be number"

    Public Shared ReadOnly Add_Server_Error As String = "Add server error"
    Public Shared ReadOnly Update_Server_Error As String = "Update server error"

    Public Shared ReadOnly Sub_Newsgroup As String = "Subscribe Newsgroup"

    Public Shared ReadOnly MNU_FILE As String = "File"
    Public Shared ReadOnly MNU_MIN As String = "Minimize"
    Public Shared ReadOnly MNU_CLOSE As String = "Close"

    Public Shared ReadOnly Get_Groups As String = "Now download group lists from server. It will take serveral minutes."

    Public Shared ReadOnly Post_Error As String = "Post error"

    ''' <summary>
    ''' Carriage return plus line feed (13, 10), the same pair that vbCrLf gives.
    ''' </summary>
    Public Shared ReadOnly NewLine As String = Chr(13) & Chr(10)

    Public Shared ReadOnly mainFormName As String = "RenriTor"
    Public Shared ReadOnly iniFileName As String = "TalmeZo-cfg.ini"
    Public Shared ReadOnly dbFileName As String = "TalmeZo-db.sdf"

    ''' <summary>
    ''' Starts with a backslash, so it can be appended directly to a path that does not end in one.
    ''' </summary>
    Public Shared ReadOnly My_Document As String = "\My Documents"

    ''' <summary>
    ''' These codes are the only values Config.sortBy is set to here. The constructor picks
    ''' sortByDate as the default.
    ''' </summary>
    Public Shared ReadOnly sortByAuthor As Integer = 1
    Public Shared ReadOnly sortBySubject As Integer = 2
    Public Shared ReadOnly sortByDate As Integer = 3

End Class

''' <summary>
''' Only one instance can exist, because the constructor is private and instant() returns the shared
''' field. Its fields are public and mutable, and they start from the defaults set in the
''' constructor.
''' </summary>
Public Class Config

    Public isViewNewGroup As Boolean

    ''' <summary>
    ''' Not set by the constructor, so it stays Nothing until assigned, as saveFileDir and
    ''' searchText do.
    ''' </summary>
    Public registerCode As String

    Public isSavePostedArticle As Boolean

    Public isQuoteOriginal As Boolean
    Public indentString As String
    Public isLimitQuoteLinesCount As Boolean
    ''' <summary>
    ''' Defaults to 20, but the flag above it defaults to False, so a new Config does not cap quoted
    ''' lines.
    ''' </summary>
    Public limitQuoteLinesCount As Integer

    Public isDeleteExpireArticle As Boolean
    Public deleteArticeExpireDay As Integer

    Public isDownloadNewestArticle As Boolean
    Public isLimitDownloadArticleCount As Boolean
    ''' <summary>
    ''' Defaults to 99 with its paired flag on. The line limit further down defaults to 999 with its
    ''' flag off.
    ''' </summary>
    Public downloadArticleLimitCount As Integer
    Public isDownloadArticleBody As Boolean
    Public isLimitDownloadArticleLinesCount As Boolean
    Public downloadArticleLimitLinesCount As Integer


    Public saveFileDir As String

    Public searchText As String
    Public isSearchAuthor As Boolean
    Public isSearchSubject As Boolean
    Public isSearchBody As Boolean
    Public isSearchMatchCase As Boolean
    Public isSearchWholeWordOnly As Boolean
    Public isSearchDown As Boolean

    Public isWarnDelThread As Boolean
    Public isWarnDelSvr As Boolean
    Public isWarnFindNewGroup As Boolean
    Public isWarnAbandonNewArticle As Boolean
    Public isWarnAbandonNewSvr As Boolean
    Public isWarnSearchBody As Boolean

    Public isShowSubject As Boolean
    Public isShowFrom As Boolean
    Public isShowDate As Boolean
    Public isShowReplyto As Boolean
    Public isShowMessageid As Boolean
    Public isShowOrg As Boolean
    Public isShowReference As Boolean
    Public isShowNewsgroups As Boolean
    Public isShowLines As Boolean

    ''' <summary>
    ''' Each color holds the Integer from Color.ToArgb widened to Long. It must be narrowed back to
    ''' Integer before it is passed to Color.FromArgb.
    ''' </summary>
    Public colorSubject As Long
    Public colorFrom As Long
    Public colorDate As Long
    Public colorReplyto As Long
    Public colorMessageid As Long
    Public colorOrg As Long
    Public colorReference As Long
    Public colorNewsgroups As Long
    Public colorLines As Long

    Public fontNameTreeSvrGroup As String
    ''' <summary>
    ''' Every font size starts at 0, while every font name starts as "Tahoma".
    ''' </summary>
    Public fontSizeTreeSvrGroup As Integer
    Public fontNameTreeThread As String
    Public fontSizeTreeThread As Integer
    Public fontNameArticle As String
    Public fontSizeArticle As Integer

    ''' <summary>
    ''' Together with sortBy, this defaults to descending order by date.
    ''' </summary>
    Public isSortByAsc As Boolean
    Public sortBy As Integer

    ''' <summary>
    ''' One of define.Group_SyncState_*, for a group subscribed by name.
    ''' </summary>
    Public defaultSyncSetting As Byte

    ''' <summary>
    ''' Returns the same object on every call. No locking is needed, because the field is filled
    ''' once by the shared initializer before first use.
    ''' </summary>
    Public Shared Function instant() As Config
        Return inst
    End Function

    ''' <summary>
    ''' The CLR runs this initializer once, when the type is first used. That happens before
    ''' instant() can return.
    ''' </summary>
    Private Shared inst As Config = New Config

    ''' <summary>
    ''' Private, so code outside this class cannot build a second Config with other defaults.
    ''' </summary>
    Private Sub New()
        Me.isViewNewGroup = True
        Me.isSavePostedArticle = True
        Me.isQuoteOriginal = True
        Me.indentString = ">"
        Me.isLimitQuoteLinesCount = False
        Me.limitQuoteLinesCount = 20
        Me.isDeleteExpireArticle = True
        Me.deleteArticeExpireDay = 60

        Me.isDownloadNewestArticle = True
        Me.isLimitDownloadArticleCount = True
        Me.downloadArticleLimitCount = 99
        Me.isDownloadArticleBody = True
        Me.isLimitDownloadArticleLinesCount = False
        Me.downloadArticleLimitLinesCount = 999

        Me.isSearchAuthor = False
        Me.isSearchSubject = True
        Me.isSearchBody = False
        Me.isSearchMatchCase = False
        Me.isSearchWholeWordOnly = False
        Me.isSearchDown = True

        Me.isWarnDelThread = True
        Me.isWarnDelSvr = True
        Me.isWarnFindNewGroup = True
        Me.isWarnAbandonNewArticle = True
        Me.isWarnAbandonNewSvr = True
        Me.isWarnSearchBody = True

        Me.isShowSubject = True
        Me.isShowFrom = True
        Me.isShowDate = True
        Me.isShowReplyto = False
        Me.isShowMessageid = False
        Me.isShowOrg = False
        Me.isShowReference = False
        Me.isShowNewsgroups = False
        Me.isShowLines = False

        Me.colorSubject = System.Drawing.Color.Red.ToArgb
        Me.colorFrom = System.Drawing.Color.Gray.ToArgb
        Me.colorDate = System.Drawing.Color.Black.ToArgb
        Me.colorReplyto = System.Drawing.Color.Black.ToArgb
        Me.colorMessageid = System.Drawing.Color.Black.ToArgb
        Me.colorOrg = System.Drawing.Color.Black.ToArgb
        Me.colorReference = System.Drawing.Color.Black.ToArgb
        Me.colorNewsgroups = System.Drawing.Color.Black.ToArgb
        Me.colorLines = System.Drawing.Color.Black.ToArgb

        Me.fontNameTreeSvrGroup = "Tahoma"
        Me.fontSizeTreeSvrGroup = 0
        Me.fontNameTreeThread = "Tahoma"
        Me.fontSizeTreeThread = 0
        Me.fontNameArticle = "Tahoma"
        Me.fontSizeArticle = 0

        Me.isSortByAsc = False
        Me.sortBy = Constant.sortByDate
        ' The sync state applied to a group subscribed by name, unless a caller changes it.
        Me.defaultSyncSetting = define.Group_SyncState_BodyAndSubject

    End Sub


End Class

''' <summary>
''' Each Declare binds to coredll, the Windows CE system library, so these members only work on that
''' platform.
''' </summary>
Public Class WindowUtil

    ''' <summary>
    ''' Either argument may be Nothing, which makes the match on class name or title alone. It
    ''' returns IntPtr.Zero when no window matches.
    ''' </summary>
    Declare Function FindWindow Lib "CoreDll" (ByVal className As String, ByVal WindowsName As String) As IntPtr
    ''' <summary>
    ''' The Win32 ShowWindow command that minimizes a window, passed as nCmdShow below.
    ''' </summary>
    Public Shared ReadOnly SW_MINIMIZE As Integer = 6
    Declare Function ShowWindow Lib "CoreDll" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Boolean

    ''' <summary>
    ''' Flag values for SipShowIM: 1 shows the software input panel and 0 hides it.
    ''' </summary>
    Private Shared ReadOnly SIPF_ON As Integer = 1
    Private Shared ReadOnly SIPF_OFF As Integer = 0

    Declare Function SipShowIM Lib "coredll" (ByVal dwFlag As Integer) As Integer

    ''' <summary>
    ''' The rectangles are passed ByRef so that the native call receives pointers to them.
    ''' </summary>
    Declare Function ScrollDC Lib "coredll" (ByVal hdc As IntPtr, _
                                            ByVal dx As Integer, _
                                            ByVal dy As Integer, _
                                            ByRef lprcScroll As Rectangle, _
                                            ByRef lprcClip As Rectangle, _
                                            ByVal hrgnUpdate As Integer, _
                                            ByRef lprcUpdate As Rectangle) As Boolean

    ''' <summary>
    ''' Ignores the result of SipShowIM, so a failure to show the panel is not reported.
    ''' </summary>
    Public Shared Sub showSip()
        SipShowIM(SIPF_ON)
    End Sub

    ''' <summary>
    ''' Hides the input panel in the same way showSip shows it, again without checking the result.
    ''' </summary>
    Public Shared Sub hiddenSip()
        SipShowIM(SIPF_OFF)
    End Sub

End Class
