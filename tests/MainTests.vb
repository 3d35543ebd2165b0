''' <summary>
''' Tests HexTask.Main by inheriting it, so that Main and WriteError can be called directly. A
''' shared constructor points Mono's registry at a random temp folder and stores that folder as
''' Location. The run test checks the order of the console lines printed by the Hex stubs. The error
''' test checks what WriteError does in the Location folder.
''' </summary>
Public Class MainTests
  Inherits HexTask.Main

  ''' <summary>
  ''' Dir ends in a slash, so file names can be appended directly, as in Dir &amp; "error.log".
  ''' </summary>
  Shared ReadOnly Dir As String = Path.GetTempPath() & Path.GetRandomFileName() & "/"
  Shared ReadOnly Key As RegistryKey

  Shared Sub New()
    ' This must be set before Registry is first used on the next line, so that Mono keeps its
    ' registry files in the temp folder.
    Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Dir & "registry")
    Key = Registry.LocalMachine.CreateSubKey("SOFTWARE\PW New Media\Helm Extensions")
    Key.SetValue("Location", Dir)
  End Sub

  <Theory, InlineData(Nothing), InlineData("true"), InlineData("True")>
  Public Sub RunCallsHexInOrder(ByVal msftpfix As String)
    ' DeleteValue with False ignores a missing value. The expected output below adds MSFTPFix only
    ' for lowercase "true", so the "True" case asserts that it is skipped.
    If msftpfix Is Nothing Then Key.DeleteValue("msftpfix", False) Else Key.SetValue("msftpfix", msftpfix)
    Dim output As New StringWriter
    Console.SetOut(output)
    Main()
    ' Each stub call prints one line. Replacing line feeds with spaces gives a flat list, hence
    ' the trailing space after the second Close.
    Assert.Equal("Go SetInfo ADMIN 0 ADMIN ProcessDomains UpdateLicence refused" & If(msftpfix = "true", " MSFTPFix", "") &
      " UpdateDomains UpdateUsers UpdateNewsletters CheckLimits Close Close ", output.ToString.Replace(vbLf, " "))
  End Sub

  <Fact>
  Public Sub WriteErrorAppendsToLogElseThrows()
    WriteError(New Exception("fault 1"))
    WriteError(New Exception("fault 2"))
    Assert.Matches("fault 1(.|\n)*fault 2", File.ReadAllText(Dir & "error.log"))
    ' Location now names a folder that does not exist, so the log cannot be written and WriteError
    ' must throw with the fault text.
    Key.SetValue("Location", Dir & "missing/")
    Assert.Contains("fault 3", Assert.Throws(Of Exception)(Sub() WriteError(New Exception("fault 3"))).Message)
  End Sub
End Class
