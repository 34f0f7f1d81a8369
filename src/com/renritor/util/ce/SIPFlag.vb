' States for CeCoreImport.SipShowIM: CEUtil.showSip passes SIPF_ON and hiddenSip passes SIPF_OFF.
Namespace com.renritor.util.ce
    Public Enum SIPFlag
        SIPF_OFF = &H0
        SIPF_ON = &H1
    End Enum
End Namespace
