' Runs one maintenance pass through late-bound COM objects created by ProgID, in a fixed order:
' set up, process domains, renew the licence if needed, run an optional log fix, then update
' domains, users and newsletters and check limits. Any exception is written to an error log whose
' folder is read from the registry.
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Public Class Main


  <STAThread()> _
  Public Shared Sub Main()
    Try


      Dim uaHex As Object = CreateObject("NorleVio.Hex.Main", "")

      uaHex.Go()
      uaHex.SetInfo("ADMIN", 0, "ADMIN")
      uaHex.ProcessDomains()


      ' Because Or is used rather than OrElse, both properties are always read.
      If Not uaHex.Licenced Or uaHex.LicenceNeedsUpdate Then uaHex.UpdateLicence()

      Dim strFix As String = uaHex.HexSetting("msftpfix", True)
      ' A missing setting counts as "false", so the fix runs only for exactly "true".
      If strFix Is Nothing Then strFix = "false"
      If strFix = "true" Then
        Dim lf As Object = CreateObject("NorleVio.Hex.LogFiles", "")
        lf.MSFTPFix()
      End If


      Dim SF As Object = CreateObject("NorleVio.Hex.SystemFunctions", "")
      SF.UpdateDomains()
      SF.UpdateUsers()
      SF.UpdateNewsletters()
      SF.CheckLimits()
      SF.Close()

      uaHex.Close()
    Catch ex As Exception
      WriteError(ex)
    End Try
  End Sub


  Protected Shared Function WriteError(ByVal E As Exception) As Object
    Dim regKey As Microsoft.Win32.RegistryKey
    Dim vendorKey As Microsoft.Win32.RegistryKey
    Dim extensionsKey As Microsoft.Win32.RegistryKey
    regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE")
    vendorKey = regKey.OpenSubKey("PW New Media")
    extensionsKey = vendorKey?.OpenSubKey("Helm Extensions")
    Try
      ' The Location value is joined to "error.log" with no separator added, so it must end with
      ' one. Missing registry keys make this line throw, which the Catch below handles.
      Dim file As New System.IO.FileInfo(extensionsKey.GetValue("Location") & "error.log")
      Dim writer As StreamWriter = file.AppendText
      writer.WriteLine(Date.Now)
      writer.WriteLine(E.ToString)
      writer.WriteLine()
      writer.Close()
    Catch
      ' If the log can't be written, the original error text is rethrown, and it escapes Main.
      Throw New Exception(E.ToString)
    End Try
    Return Nothing
  End Function
End Class
