' Stand-in for the Hex COM components: each call prints its name; it holds no licence and renewal is refused.
Namespace Global.NorleVio.Hex

  Public Class Main
    Public ReadOnly Property Licenced As Boolean
    Public ReadOnly Property LicenceNeedsUpdate As Boolean

    Public Sub Go()
      Console.WriteLine("Go")
    End Sub

    Public Sub SetInfo(ByVal user As String, ByVal id As Integer, ByVal role As String)
      Console.WriteLine("SetInfo " & user & " " & id & " " & role)
    End Sub

    Public Sub ProcessDomains()
      Console.WriteLine("ProcessDomains")
    End Sub

    Public Sub UpdateLicence()
      Console.WriteLine("UpdateLicence refused")
    End Sub

    Public Function HexSetting(ByVal name As String, ByVal flag As Boolean) As String
      Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\PW New Media\Helm Extensions")?.GetValue(name)
    End Function

    Public Sub Close()
      Console.WriteLine("Close")
    End Sub
  End Class

  Public Class LogFiles
    Public Sub MSFTPFix()
      Console.WriteLine("MSFTPFix")
    End Sub
  End Class

  Public Class SystemFunctions
    Public Sub UpdateDomains()
      Console.WriteLine("UpdateDomains")
    End Sub

    Public Sub UpdateUsers()
      Console.WriteLine("UpdateUsers")
    End Sub

    Public Sub UpdateNewsletters()
      Console.WriteLine("UpdateNewsletters")
    End Sub

    Public Sub CheckLimits()
      Console.WriteLine("CheckLimits")
    End Sub

    Public Sub Close()
      Console.WriteLine("Close")
    End Sub
  End Class

End Namespace
