' Holds the settings for reaching an SAP system, with the direct fields and the HTTP fields side
' by side and ConnectionType telling which kind of connection is meant.
Namespace AldaZo
<Serializable()> _
Public Class SAPConnection
    Public Server As String = ""
    Public SystemNumber As Integer = 1
    Public Username As String = ""
    Public Password As String = ""
    Public Language As String = "EN"
    Public ClientID As String = ""

    Public Enum SAPConnectionTypes
        DIRECT
        HTTP
    End Enum

    ''' <summary>
    ''' New instances start as DIRECT.
    ''' </summary>
    Public ConnectionType As SAPConnectionTypes = SAPConnectionTypes.DIRECT

    Public HttpURL As String = ""
    Public HttpProxy As String = ""
    Public HttpProxyUsername As String = ""
    Public HttpProxyPassword As String = ""
    Public HttpTimeout As Integer = 240
End Class
End Namespace
