Imports NUnit.Framework
Imports Lucid.Applications

Public Class FormTests
  Private Shared Function OpenForm() As frmMain
    Dim form As New frmMain

    form.Show()
    Return form
  End Function

  ''' <summary>
  ''' The log is cleared first because the Test button only appends, so the returned text holds just
  ''' this click's output.
  ''' </summary>
  Private Shared Function TestConnection(ByVal form As frmMain, ByVal password As String) As String
    form.rtbLog.Clear()
    form.txtPassword.Text = password
    form.btnTest.PerformClick()
    Return form.rtbLog.Text
  End Function

  <Test>
  Public Sub LoadListsServers()
    Dim form As frmMain = OpenForm()

    Assert.That(form.cboServer.Items, Does.Contain("localhost"))
    ' Load writes the resolved sqlcmd path into the log when no file exists there, so this checks
    ' the start of that message.
    Assert.That(form.rtbLog.Text, Does.StartWith("SQLCMD.EXE not found."))
  End Sub

  <Test>
  Public Sub TestButtonLogsServerAnswer()
    Dim form As frmMain = OpenForm()

    form.cboServer.Text = "localhost"
    ' In VB, `""` inside a literal is one quote, so the password sent is Lucid"Pass1.
    Assert.That(TestConnection(form, "Lucid""Pass1"), Does.Contain("MariaDB"))
    Assert.That(TestConnection(form, "wrong"), Does.Contain("Access denied"))
    Assert.That(TestConnection(form, ""), Does.Contain("MariaDB"))
  End Sub

  <Test>
  Public Sub InstallerRegistersDriver()
    ' The path climbs four folders up from the test output directory to the stub installer.
    Dim installer As String = AppDomain.CurrentDomain.BaseDirectory + "../../../../stubs/msodbcsql.msi"

    Assert.That(RunProcessWithoutOutput(installer, ""), [Is].EqualTo("OK"))
    Assert.That(DriverList(), [Is].EqualTo({"ODBC Driver 17 for SQL Server"}))
    ' A file that is not an installer must give a non-empty result other than "OK".
    Assert.That(RunProcessWithoutOutput(AppDomain.CurrentDomain.BaseDirectory + "odbc_drivers.txt", ""), [Is].Not.EqualTo("OK").And.Not.Empty)
  End Sub

  <Test>
  Public Sub SaveWritesEncryptedSettings()
    Dim form As frmMain = OpenForm()
    Dim expected As String = "Driver={ODBC Driver 18 for SQL Server};Server=localhost;Database=lucid;Uid=sa;Pwd=Lucid""Pass1;MARS_Connection=yes;"
    Dim bytes As Byte()

    ' A one-item data source makes that driver the combo's text, which fills the driver part of
    ' `expected`.
    form.cboDriver.DataSource = {"ODBC Driver 18 for SQL Server"}
    form.cboServer.Text = "localhost"
    form.txtDatabase.Text = "lucid"
    form.txtUser.Text = "sa"
    form.txtPassword.Text = "Lucid""Pass1"
    form.btnSave.PerformClick()
    bytes = IO.File.ReadAllBytes(AppDomain.CurrentDomain.BaseDirectory + ProductSettingsFilename)
    Assert.That(DecryptBytesToString(bytes, Cipher), [Is].EqualTo(expected))
    ' Reading the raw bytes as UTF-8 checks that the password fragment never appears in plain
    ' form.
    Assert.That(Text.Encoding.UTF8.GetString(bytes), Does.Not.Contain("Pass1"))
    ' A new form's Load decrypts and logs the saved file.
    Assert.That(OpenForm().rtbLog.Text, Does.Contain(expected))
  End Sub
End Class
