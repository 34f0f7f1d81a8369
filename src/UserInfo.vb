Imports Microsoft.WindowsCE.Forms
Imports OpenNETCF.Win32
Imports System.Text

' 1. mobile use the same way like pc. first name + last name + email address.
' 2. In editing mode spaces(if any) will be stored in Regitry. So here I remove them when start these apps. But in other apps the info get from regtistry will contain those spaces; so need to be trimmed.

Public Class UserInfo
    ''' <summary>
    ''' Returns Nothing when the key or the Owner value is missing. Only the first 72 bytes (36
    ''' UTF-16 characters) are decoded, and trailing NULs are trimmed.
    ''' </summary>
    Public Shared Function getPPCOwnerStr() As String
        Dim regKey As RegistryKey = Registry.CurrentUser
        regKey = regKey.OpenSubKey("ControlPanel\Owner")
        Dim userNameStr As String
        If Not regKey Is Nothing Then
            Dim o As Object = regKey.GetValue("Owner")
            If Not o Is Nothing Then
                userNameStr = Encoding.Unicode.GetString(CType(o, Byte()), 0, 72).TrimEnd(New Char() {Chr(0)})
            End If
            regKey.Close()
        End If
        Return userNameStr
    End Function

    ''' <summary>
    ''' Multiplies the bytes at indexes 0, 2, 4 and 6, with fixed defaults when the input is
    ''' short, then cuts or right-pads to six digits. Bytes 2,0,3,0,5,0,7 give 210 and so
    ''' "210000". Null or empty input gives Nothing.
    ''' </summary>
    Public Shared Function genUserSN(ByVal owner() As Byte) As String
        Dim baseNum1, baseNum2, baseNum3, baseNum4 As Byte
        Dim result As String
        If Not owner Is Nothing AndAlso owner.Length > 0 Then
            If owner.Length >= 7 Then
                baseNum4 = owner(6)
            Else
                baseNum4 = 77
            End If
            If owner.Length >= 5 Then
                baseNum3 = owner(4)
            Else
                baseNum3 = 55
            End If
            If owner.Length >= 3 Then
                baseNum2 = owner(2)
            Else
                baseNum2 = 33
            End If
            If owner.Length >= 1 Then
                baseNum1 = owner(0)
            Else
                baseNum1 = 11
            End If
            result = CStr(CInt(baseNum1) * baseNum3 * baseNum2 * baseNum4)

            If result.Length > 6 Then
                result = result.Substring(0, 6)
            Else
                result = result + New [String]("0"c, 6 - result.Length)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Squares the number and keeps six digits the same way, so "210000" gives 44100000000 and
    ''' then "441000". A non-numeric sn throws.
    ''' </summary>
    Public Shared Function getPwdFromSN(ByVal sn As String) As String
        Dim result As String
        If Not Util.isBlankOrNull(sn) Then
            Dim tmp As Long = CLng(sn)
            tmp = tmp * tmp
            result = CStr(tmp)
            If result.Length > 6 Then
                result = result.Substring(0, 6)
            Else
                result = result + New [String]("0"c, 6 - result.Length)
            End If
        End If
        Return result
    End Function

End Class
