<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.lblDriver = New System.Windows.Forms.Label()
    Me.cboDriver = New System.Windows.Forms.ComboBox()
    Me.btnInstall = New System.Windows.Forms.Button()
    Me.lblServer = New System.Windows.Forms.Label()
    Me.cboServer = New System.Windows.Forms.ComboBox()
    Me.lblDatabase = New System.Windows.Forms.Label()
    Me.txtDatabase = New System.Windows.Forms.TextBox()
    Me.lblUser = New System.Windows.Forms.Label()
    Me.txtUser = New System.Windows.Forms.TextBox()
    Me.lblPassword = New System.Windows.Forms.Label()
    Me.txtPassword = New System.Windows.Forms.TextBox()
    Me.btnTest = New System.Windows.Forms.Button()
    Me.btnSave = New System.Windows.Forms.Button()
    Me.rtbLog = New System.Windows.Forms.RichTextBox()
    Me.dlgInstaller = New System.Windows.Forms.OpenFileDialog()
    Me.SuspendLayout()
    '
    'lblDriver
    '
    Me.lblDriver.AutoSize = True
    Me.lblDriver.Location = New System.Drawing.Point(12, 15)
    Me.lblDriver.Name = "lblDriver"
    Me.lblDriver.Text = "Driver"
    '
    'cboDriver
    '
    Me.cboDriver.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboDriver.Location = New System.Drawing.Point(90, 12)
    Me.cboDriver.Name = "cboDriver"
    Me.cboDriver.Size = New System.Drawing.Size(260, 21)
    Me.cboDriver.TabIndex = 0
    '
    'btnInstall
    '
    Me.btnInstall.Location = New System.Drawing.Point(356, 11)
    Me.btnInstall.Name = "btnInstall"
    Me.btnInstall.Size = New System.Drawing.Size(110, 23)
    Me.btnInstall.TabIndex = 1
    Me.btnInstall.Text = "Install driver..."
    '
    'lblServer
    '
    Me.lblServer.AutoSize = True
    Me.lblServer.Location = New System.Drawing.Point(12, 42)
    Me.lblServer.Name = "lblServer"
    Me.lblServer.Text = "Server"
    '
    'cboServer
    '
    Me.cboServer.Location = New System.Drawing.Point(90, 39)
    Me.cboServer.Name = "cboServer"
    Me.cboServer.Size = New System.Drawing.Size(260, 21)
    Me.cboServer.TabIndex = 2
    '
    'lblDatabase
    '
    Me.lblDatabase.AutoSize = True
    Me.lblDatabase.Location = New System.Drawing.Point(12, 69)
    Me.lblDatabase.Name = "lblDatabase"
    Me.lblDatabase.Text = "Database"
    '
    'txtDatabase
    '
    Me.txtDatabase.Location = New System.Drawing.Point(90, 66)
    Me.txtDatabase.Name = "txtDatabase"
    Me.txtDatabase.Size = New System.Drawing.Size(260, 20)
    Me.txtDatabase.TabIndex = 3
    '
    'lblUser
    '
    Me.lblUser.AutoSize = True
    Me.lblUser.Location = New System.Drawing.Point(12, 96)
    Me.lblUser.Name = "lblUser"
    Me.lblUser.Text = "User"
    '
    'txtUser
    '
    Me.txtUser.Location = New System.Drawing.Point(90, 93)
    Me.txtUser.Name = "txtUser"
    Me.txtUser.Size = New System.Drawing.Size(260, 20)
    Me.txtUser.TabIndex = 4
    '
    'lblPassword
    '
    Me.lblPassword.AutoSize = True
    Me.lblPassword.Location = New System.Drawing.Point(12, 123)
    Me.lblPassword.Name = "lblPassword"
    Me.lblPassword.Text = "Password"
    '
    'txtPassword
    '
    Me.txtPassword.Location = New System.Drawing.Point(90, 120)
    Me.txtPassword.Name = "txtPassword"
    Me.txtPassword.Size = New System.Drawing.Size(260, 20)
    Me.txtPassword.TabIndex = 5
    Me.txtPassword.UseSystemPasswordChar = True
    '
    'btnTest
    '
    Me.btnTest.Location = New System.Drawing.Point(194, 147)
    Me.btnTest.Name = "btnTest"
    Me.btnTest.Size = New System.Drawing.Size(75, 23)
    Me.btnTest.TabIndex = 6
    Me.btnTest.Text = "Test"
    '
    'btnSave
    '
    Me.btnSave.Location = New System.Drawing.Point(275, 147)
    Me.btnSave.Name = "btnSave"
    Me.btnSave.Size = New System.Drawing.Size(75, 23)
    Me.btnSave.TabIndex = 7
    Me.btnSave.Text = "Save"
    '
    'rtbLog
    '
    Me.rtbLog.Location = New System.Drawing.Point(12, 176)
    Me.rtbLog.Name = "rtbLog"
    Me.rtbLog.ReadOnly = True
    Me.rtbLog.Size = New System.Drawing.Size(454, 170)
    Me.rtbLog.TabIndex = 8
    Me.rtbLog.Text = ""
    '
    'dlgInstaller
    '
    Me.dlgInstaller.Filter = "Installer|*.msi;*.exe"
    '
    'frmMain
    '
    Me.ClientSize = New System.Drawing.Size(478, 358)
    Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblDriver, Me.cboDriver, Me.btnInstall, Me.lblServer, Me.cboServer, Me.lblDatabase, Me.txtDatabase, Me.lblUser, Me.txtUser, Me.lblPassword, Me.txtPassword, Me.btnTest, Me.btnSave, Me.rtbLog})
    Me.Name = "frmMain"
    Me.Text = "Lucid Applications"
    Me.ResumeLayout(False)
    Me.PerformLayout()
  End Sub

  Friend WithEvents lblDriver As System.Windows.Forms.Label
  Friend WithEvents cboDriver As System.Windows.Forms.ComboBox
  Friend WithEvents btnInstall As System.Windows.Forms.Button
  Friend WithEvents lblServer As System.Windows.Forms.Label
  Friend WithEvents cboServer As System.Windows.Forms.ComboBox
  Friend WithEvents lblDatabase As System.Windows.Forms.Label
  Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
  Friend WithEvents lblUser As System.Windows.Forms.Label
  Friend WithEvents txtUser As System.Windows.Forms.TextBox
  Friend WithEvents lblPassword As System.Windows.Forms.Label
  Friend WithEvents txtPassword As System.Windows.Forms.TextBox
  Friend WithEvents btnTest As System.Windows.Forms.Button
  Friend WithEvents btnSave As System.Windows.Forms.Button
  Friend WithEvents rtbLog As System.Windows.Forms.RichTextBox
  Friend WithEvents dlgInstaller As System.Windows.Forms.OpenFileDialog
End Class
