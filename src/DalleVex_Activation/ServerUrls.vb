' Builds the licence server's endpoint addresses as shared strings. Each one appends a fixed path
' to a single base address, and that base address can be overridden through an environment
' variable read when the class is first used.
Namespace DalleVex_Activation
    Public Class ServerUrls
        ''' <summary>The licence server, unless the TCAAT_LICENSING_URL setting points elsewhere.</summary>
        Public Shared BaseUrl As String = If(Environment.GetEnvironmentVariable("TCAAT_LICENSING_URL"), "https://licensing.example")
        ''' <summary>
        ''' Shared field initialisers run once, in order, when the class is first used. Each
        ''' endpoint is therefore concatenated from BaseUrl at that moment, and assigning BaseUrl
        ''' later leaves these addresses unchanged.
        ''' </summary>
        Public Shared Activation As String = BaseUrl + "/Activation"
        Public Shared Surrender As String = BaseUrl + "/Surrender"
        Public Shared ReActivateSurrender As String = BaseUrl + "/Activate_Surrender"
        Public Shared Formattedsystem As String = BaseUrl + "/Formattedsystem"
        Public Shared Dailyverification As String = BaseUrl + "/LicenseVerify"
        Public Shared Updates As String = BaseUrl + "/Updates"
        Public Shared GPTAPICall As String = BaseUrl + "/getopenaikey"
    End Class
End Namespace
