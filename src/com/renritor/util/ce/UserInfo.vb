' Reads the device owner name from the registry and derives two six-digit strings from owner data.
' genUserSN multiplies four of the owner bytes together. getPwdFromSN squares the number it is
' given. Both cut or zero-pad the decimal text to six characters. The methods share no state, so
' the caller passes the bytes and the number from one to the next.
Imports System.Text
Imports OpenNETCF.Win32


Namespace com.renritor.util.ce
Public Class UserInfo
    Public Shared Function getPPCOwnerStr() As String
        Dim key As RegistryKey = Registry.CurrentUser

        key = key.OpenSubKey("ControlPanel\Owner")

        Dim str As String = Nothing
        If Not key Is Nothing Then
            Dim Owner As Object = key.GetValue("Owner")

            If Not Owner Is Nothing Then
                Dim temp As Char() = {ChrW(0)}
                ' Decodes the first 72 bytes as UTF-16, which is 36 characters, and trims trailing
                ' null characters. A stored value shorter than 72 bytes makes GetString throw.
                str = System.Text.Encoding.Unicode.GetString(CType(Owner, Byte()), 0, 72).TrimEnd(CType(temp, Char()))
            End If
            key.Close()
        End If
        Return str
    End Function

    Public Shared Function genUserSN(ByVal owner() As Byte) As String
        Dim i1, i2, i3, i4 As Byte
        Dim sn As String

        If Not (owner Is Nothing) AndAlso owner.Length > 0 Then
            ' Uses bytes 0, 2, 4 and 6, and fills missing positions with fixed values. With bytes
            ' 1,x,2,x,3,x,4 the product is 1*3*2*4 = 24.
            If owner.Length >= 7 Then
                i4 = owner(6)
            Else
                i4 = 77
            End If
            If owner.Length >= 5 Then
                i3 = owner(4)
            Else
                i3 = 55
            End If
            If owner.Length >= 3 Then
                i2 = owner(2)
            Else
                i2 = 33
            End If
            If owner.Length >= 1 Then
                i1 = owner(0)
            Else
                i1 = 11
            End If
            ' The product is Integer arithmetic, so one larger than 2,147,483,647 (possible, since
            ' 255^4 is about 4.2 billion) raises OverflowException.
            sn = CType((CInt(i1) * i3 * i2 * i4), String)
            ' Keeps the first six digits or pads on the right with zeros: 24 becomes "240000", and
            ' 1234567 becomes "123456".
            If sn.Length > 6 Then
                sn = sn.Substring(0, 6)
            Else
                sn &= New String("0"c, 6 - sn.Length)
            End If
            Return sn
        End If
        Return Nothing
    End Function

    Public Shared Function getPwdFromSN(ByVal sn As String) As String
        If Not (Util.isBlankOrNull(sn)) Then
            ' Non-numeric text throws here. A six-digit value squared fits in a Long: "240000"
            ' gives 57600000000, which is cut to "576000".
            Dim l As Long = CType(sn, Long)
            l = l * l
            Dim str As String = CType(l, String)
            If str.Length > 6 Then
                str = str.Substring(0, 6)
            Else
                str &= New String("0"c, 6 - str.Length)
            End If

            Return str
        End If
        Return Nothing
    End Function
End Class
End Namespace
