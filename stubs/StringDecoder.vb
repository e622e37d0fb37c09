' Stand-in for StringTables.StringDecoder, which hides the plug-in's own strings. It decodes
' nothing: each function answers a placeholder that names its number.
Namespace StringTables
Public Class StringDecoder

    Public Shared Function GetDecodedString10() As String
        Return "[10]"
    End Function

    Public Shared Function GetDecodedString15() As String
        Return "[15]"
    End Function

    Public Shared Function GetDecodedString61() As String
        Return "[61]"
    End Function

    Public Shared Function GetDecodedString62() As String
        Return "[62]"
    End Function

    Public Shared Function GetDecodedString63() As String
        Return "[63]"
    End Function

    Public Shared Function GetDecodedString64() As String
        Return "[64]"
    End Function

    Public Shared Function GetDecodedString65() As String
        Return "[65]"
    End Function

    Public Shared Function GetDecodedString66() As String
        Return "[66]"
    End Function

    Public Shared Function GetDecodedString67() As String
        Return "[67]"
    End Function

    Public Shared Function GetDecodedString68() As String
        Return "[68]"
    End Function

    Public Shared Function GetDecodedString69() As String
        Return "[69]"
    End Function

    Public Shared Function GetDecodedString77() As String
        Return "[77]"
    End Function

    Public Shared Function GetDecodedString78() As String
        Return "[78]"
    End Function

    Public Shared Function GetDecodedString80() As String
        Return "[80]"
    End Function

    Public Shared Function GetDecodedString81() As String
        Return "[81]"
    End Function

    Public Shared Function GetDecodedString82() As String
        Return "[82]"
    End Function

    Public Shared Function GetDecodedString83() As String
        Return "[83]"
    End Function

    Public Shared Function GetDecodedString84() As String
        Return "[84]"
    End Function

    Public Shared Function GetDecodedString85() As String
        Return "[85]"
    End Function

    Public Shared Function GetDecodedString86() As String
        Return "[86]"
    End Function

    Public Shared Function GetDecodedString87() As String
        Return "[87]"
    End Function

    Public Shared Function GetDecodedString88() As String
        Return "[88]"
    End Function

    Public Shared Function GetDecodedString89() As String
        Return "[89]"
    End Function

    Public Shared Function GetDecodedString90() As String
        Return "[90]"
    End Function

    Public Shared Function GetDecodedString91() As String
        Return "[91]"
    End Function

    Public Shared Function GetDecodedString92() As String
        Return "[92]"
    End Function

    Public Shared Function GetDecodedString93() As String
        Return "[93]"
    End Function

    Public Shared Function GetDecodedString94() As String
        Return "[94]"
    End Function

    Public Shared Function GetDecodedString95() As String
        Return "[95]"
    End Function

    Public Shared Function GetDecodedString96() As String
        Return "[96]"
    End Function

    Public Shared Function GetDecodedString97() As String
        Return "[97]"
    End Function

    Public Shared Function GetDecodedString98() As String
        Return "[98]"
    End Function

    Public Shared Function GetDecodedString99() As String
        Return "[99]"
    End Function

    Public Shared Function GetDecodedString100() As String
        Return "[100]"
    End Function

    Public Shared Function GetDecodedString101() As String
        Return "[101]"
    End Function

    Public Shared Function GetDecodedString102() As String
        Return "[102]"
    End Function

    Public Shared Function GetDecodedString103() As String
        Return "[103]"
    End Function

    Public Shared Function GetDecodedString104() As String
        Return "[104]"
    End Function

    Public Shared Function GetDecodedString105() As String
        Return "[105]"
    End Function

    Public Shared Function GetDecodedString106() As String
        Return "[106]"
    End Function

    Public Shared Function GetDecodedString107() As String
        Return "[107]"
    End Function

    Public Shared Function GetDecodedString108() As String
        Return "[108]"
    End Function

    Public Shared Function GetDecodedString109() As String
        Return "[109]"
    End Function

    Public Shared Function GetDecodedString110() As String
        Return "[110]"
    End Function

    Public Shared Function GetDecodedString111() As String
        Return "[111]"
    End Function

    Public Shared Function GetDecodedString112() As String
        Return "[112]"
    End Function

    Public Shared Function GetDecodedString113() As String
        Return "[113]"
    End Function

    Public Shared Function GetDecodedString114() As String
        Return "[114]"
    End Function

    Public Shared Function GetDecodedString115() As String
        Return "[115]"
    End Function

    Public Shared Function GetDecodedString116() As String
        Return "[116]"
    End Function

    Public Shared Function GetDecodedString117() As String
        Return "[117]"
    End Function

    Public Shared Function GetDecodedString118() As String
        Return "[118]"
    End Function

    Public Shared Function GetDecodedString119() As String
        Return "[119]"
    End Function

    Public Shared Function GetDecodedString120() As String
        Return "[120]"
    End Function

    Public Shared Function GetDecodedString121() As String
        Return "[121]"
    End Function

    Public Shared Function GetDecodedString122() As String
        Return "[122]"
    End Function

    Public Shared Function GetDecodedString123() As String
        Return "[123]"
    End Function

    Public Shared Function GetDecodedString124() As String
        Return "[124]"
    End Function

    Public Shared Function GetDecodedString125() As String
        Return "[125]"
    End Function

    Public Shared Function GetDecodedString126() As String
        Return "[126]"
    End Function

    Public Shared Function GetDecodedString127() As String
        Return "[127]"
    End Function

    Public Shared Function GetDecodedString128() As String
        Return "[128]"
    End Function

    Public Shared Function GetDecodedString129() As String
        Return "[129]"
    End Function

    Public Shared Function GetDecodedString130() As String
        Return "[130]"
    End Function

    Public Shared Function GetDecodedString131() As String
        Return "[131]"
    End Function
End Class
End Namespace
