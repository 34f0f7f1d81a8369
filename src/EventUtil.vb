''' <summary>
''' Holds Windows CE notification event codes and the command-line strings a program receives when
''' the system launches it for such events. It also binds CeRunAppAtEvent from Coredll, which
''' registers an application path to be run when the given event code occurs.
''' </summary>
Public Class EventUtil
    ''' <summary>
    ''' Passing this code to CeRunAppAtEvent removes the application's existing registrations.
    ''' </summary>
    Public Shared NOTIFICATION_EVENT_NONE As Integer = &H0
    Public Shared NOTIFICATION_EVENT_TIME_CHANGE As Integer = &H1
    Public Shared NOTIFICATION_EVENT_SYNC_END As Integer = &H2
    Public Shared NOTIFICATION_EVENT_DEVICE_CHANGE As Integer = &H7
    Public Shared NOTIFICATION_EVENT_RS232_DETECTED As Integer = &H9
    Public Shared NOTIFICATION_EVENT_RESTORE_END As Integer = &HA
    Public Shared NOTIFICATION_EVENT_WAKEUP As Integer = &HB      ' When a REAL system resume occurs on the handheld. i.e. only once per resume.
    Public Shared NOTIFICATION_EVENT_TZ_CHANGE As Integer = &HC  ' A change to timezone info has occured.

    Public Shared APP_RUN_AT_TIME As String = "AppRunAtTime"
    Public Shared APP_RUN_TO_HANDLE_NOTIFICATION As String = "AppRunToHandleNotification"
    Public Shared APP_RUN_AFTER_TIME_CHANGE As String = "AppRunAfterTimeChange"
    Public Shared APP_RUN_AFTER_SYNC As String = "AppRunAfterSync"
    Public Shared APP_RUN_AT_DEVICE_CHANGE As String = "AppRunDeviceChange"
    Public Shared APP_RUN_AT_RS232_DETECT As String = "AppRunAtRs232Detect"
    Public Shared APP_RUN_AFTER_RESTORE As String = "AppRunAfterRestore"

    Declare Function CeRunAppAtEvent Lib "Coredll" ( _
        ByVal pwszAppName As String, _
        ByVal lWhichEvent As Integer) _
    As Boolean
End Class
