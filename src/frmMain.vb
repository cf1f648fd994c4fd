''' <summary>
''' Sets up a connection to a database server, stores the resulting connection string encrypted in a
''' file beside the executable, and reports every step in the rich-text log. Load fills
''' `sqlCmdFile`, and the Test button relies on it. If no file exists at the resolved sqlcmd path,
''' Load logs that path in red and falls back to the bare `sqlcmd.exe` name. Load also lists the
''' servers and drivers, and shows any previously saved settings decrypted in blue.
''' </summary>
Public Class frmMain
  Private sqlCmdFile As String

  Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    Dim settingsFile As String = AppDomain.CurrentDomain.BaseDirectory + ProductSettingsFilename

    sqlCmdFile = GetSqlCmdPath()
    If Not My.Computer.FileSystem.FileExists(sqlCmdFile) Then
      AppendText(rtbLog, sqlCmdFile + vbCrLf, Color.Red)
      sqlCmdFile = "sqlcmd.exe"
    End If
    cboServer.Items.AddRange(ServerList(sqlCmdFile, "-L").ToArray())
    cboDriver.DataSource = DriverList()
    If My.Computer.FileSystem.FileExists(settingsFile) Then
      AppendText(rtbLog, DecryptBytesToString(My.Computer.FileSystem.ReadAllBytes(settingsFile), Cipher) + vbCrLf, Color.Blue)
    End If
  End Sub

  Private Sub btnInstall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInstall.Click
    Dim result As String

    If dlgInstaller.ShowDialog() = DialogResult.OK Then
      result = RunProcessWithoutOutput(dlgInstaller.FileName, "")
      AppendText(rtbLog, result + vbCrLf, If(result = "OK", Color.Green, Color.Red))
      ' Rebinding the list picks up a driver the installer has just registered.
      cboDriver.DataSource = DriverList()
    End If
  End Sub

  Private Sub btnTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTest.Click
    AppendText(rtbLog, RunSqlCmd(sqlCmdFile, cboServer.Text, txtPassword.Text, "test_connection.sql") + vbCrLf, rtbLog.ForeColor)
  End Sub

  Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
    ' Example: with server "localhost", "?server" in the template becomes "localhost".
    Dim settings As String = ConnectionString.Replace("?driver", cboDriver.Text).Replace("?server", cboServer.Text).Replace("?database", txtDatabase.Text).Replace("?user", txtUser.Text).Replace("?password", txtPassword.Text)

    My.Computer.FileSystem.WriteAllBytes(AppDomain.CurrentDomain.BaseDirectory + ProductSettingsFilename, EncryptStringToBytes(settings, Cipher), False)
    AppendText(rtbLog, "Settings saved." + vbCrLf, Color.Green)
  End Sub
End Class
