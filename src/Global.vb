Imports Microsoft.VisualBasic.FileIO
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Collections.ObjectModel

''' <summary>
''' Provides shared helpers: listing SQL Server instances and installed ODBC drivers, finding
''' sqlcmd.exe and running it against a script in the application folder, starting other processes,
''' reversible byte and character shifting with a repeated key string, and coloured appending to a
''' RichTextBox. ServerList and RunSqlCmd both go through RunProcessWithOutput, which returns
''' trimmed standard output, and GetSqlCmdPath finds the executable path that RunSqlCmd takes as its
''' first argument. Each Encrypt function has a matching Decrypt that must get the same key string.
''' The byte pair agrees on one extra trailing byte. Calls keep no state between them beyond these
''' constants.
''' </summary>
Module [Global]

  Friend Const ProductSettingsFilename As String = "product_settings.txt"
  Friend Const ShellCommand As String = "sqlcmd.exe {0} {1} -i {2} -o {3}"
  ''' <summary>
  ''' Tokens prefixed with ? mark values to substitute; the driver token sits inside braces so
  ''' driver names containing spaces stay one value.
  ''' </summary>
  Friend Const ConnectionString As String = "Driver={?driver};Server=?server;Database=?database;Uid=?user;Pwd=?password;MARS_Connection=yes;"
  Friend Const OdbcDriverKey As String = "HKEY_LOCAL_MACHINE\SOFTWARE\ODBC\ODBCINST.INI\ODBC Drivers"
  ''' <summary>
  ''' Format arguments are a drive root such as C:\ and a program folder name, giving for example
  ''' C:\Program Files\Microsoft SQL Server\.
  ''' </summary>
  Friend Const SqlCmdPath As String = "{0}{1}\Microsoft SQL Server\"
  Friend Const Cipher As String = "YOUR_CIPHER_KEY"

  Public Function ServerList(ByVal filename As String, ByVal arguments As String) As List(Of String)
    Dim servers As List(Of String)
    Dim result As String

    ' Traced example: output "Servers:" CRLF "    A" CRLF "    B" loses its spaces, becomes
    ' "Servers:|A|B", splits into Servers:, A and B, and the filter below keeps A and B.
    result = RunProcessWithOutput(filename, arguments).Replace(" ", "").Replace(ControlChars.CrLf, "|").Replace("||", "").Replace("|Servers:|", "")
    servers = result.Split("|").ToList()
    Return servers.Where(Function(s) Not s.Contains("Servers:")).ToList()
  End Function

  Public Function DriverList() As List(Of String)
    ' The file lists one driver name per line; each name is checked as a value name under the ODBC
    ' Drivers registry key.
    Dim drivers As List(Of String) = Split(My.Computer.FileSystem.ReadAllText(AppDomain.CurrentDomain.BaseDirectory + "odbc_drivers.txt"), Environment.NewLine).ToList()
    Dim installedList As New List(Of String)
    Dim regResult As String

    For Each odbcDriver In drivers
      ' The upper-casing makes the comparison ignore case, and a missing value yields the ""
      ' default, so that driver is skipped.
      regResult = My.Computer.Registry.GetValue(OdbcDriverKey, odbcDriver, "").ToString.ToUpper
      If (regResult = "INSTALLED") Then
        installedList.Add(odbcDriver)
      End If
    Next
    Return installedList
  End Function

  Public Function RunSqlCmd(ByVal sqlCmdPath As String, ByVal server As String, ByVal password As String, ByVal scriptFile As String) As String
    Dim startString As String

    ' With no password, no -U/-P pair is passed to sqlcmd. In both branches the script path is
    ' taken relative to the application folder and wrapped in quotes.
    If (password = "") Then
      startString = String.Format("-S {0} {1} -i {3}{2}{3} -h -1 -W", server, "", AppDomain.CurrentDomain.BaseDirectory + scriptFile, ControlChars.Quote)
    Else
      ' Applies Windows argument quoting: backslashes before a quote are doubled and the quote is
      ' escaped, and trailing backslashes are doubled so they cannot escape the closing quote; p"w
      ' becomes p\"w and ab\ becomes ab\\.
      Dim quotedPassword As String = Regex.Replace(Regex.Replace(password, "(\\*)""", "$1$1\"""), "(\\+)$", "$1$1")
      ' -h -1 suppresses column headers and -W trims trailing spaces, so the returned text is
      ' plain values.
      startString = String.Format("-S {0} {1} -i {3}{2}{3} -h -1 -W", server, String.Format("-U sa -P {1}{0}{1}", quotedPassword, ControlChars.Quote), AppDomain.CurrentDomain.BaseDirectory + scriptFile, ControlChars.Quote)
    End If
    Return RunProcessWithOutput(sqlCmdPath, startString)
  End Function

  Public Function RunProcessWithOutput(ByVal filename As String, ByVal arguments As String) As String
    Dim p As New Process
    Dim resultString As String

    p.StartInfo.CreateNoWindow = True
    p.StartInfo.RedirectStandardOutput = True
    p.StartInfo.FileName = filename
    p.StartInfo.Arguments = arguments
    p.StartInfo.UseShellExecute = False
    p.Start()

    ' Standard output is read to the end before WaitForExit, because a child that fills the pipe
    ' buffer would otherwise block and neither side would finish.
    resultString = p.StandardOutput.ReadToEnd.Trim()
    p.WaitForExit()
    p.Close()

    Return resultString
  End Function

  Public Function RunProcessWithoutOutput(ByVal filename As String, ByVal arguments As String) As String
    Dim p As New Process
    Dim result As String

    result = "OK"
    Try
      p.StartInfo.CreateNoWindow = True
      p.StartInfo.FileName = filename
      p.StartInfo.Arguments = arguments
      ' Shell execution allows no output redirection, so only the exit code and exceptions are
      ' seen.
      p.StartInfo.UseShellExecute = True
      p.Start()
      p.WaitForExit()
      ' Only exit code 1602 changes the result; any other exit code still returns "OK", and a
      ' failure to start returns the exception message.
      If (p.ExitCode = 1602) Then result = "The operation was canceled by the user"
      p.Close()
    Catch ex As Exception
      result = ex.Message
    End Try
    Return result
  End Function

  Public Function GetSqlCmdPath() As String
    Dim result As ReadOnlyCollection(Of String) = Nothing
    Dim path_program_list As New List(Of String)
    Dim drives As IEnumerable(Of String)
    Dim sqlcmd_path As String = ""

    path_program_list.Add("Program Files")
    If Environment.Is64BitOperatingSystem Then
      path_program_list.Add("Program Files (x86)")
      ' On 64-bit systems the order becomes Program Files (x86) first, then Program Files.
      path_program_list.Reverse()
    End If

    drives = (From di In My.Computer.FileSystem.Drives() Where di.DriveType = IO.DriveType.Fixed Order By di.Name Select di.Name) 'Drive C first, sometimes D is the optical device...
    For Each path_program In path_program_list
      For Each drv In drives 'Drive path
        Dim path As String = String.Format(SqlCmdPath, drv, path_program)
        If My.Computer.FileSystem.DirectoryExists(path) Then
          Dim pathlist As IEnumerable(Of String)
          ' Keeps only subfolders whose names consist of digits and spaces, and searches each of
          ' them recursively.
          pathlist = (From f In My.Computer.FileSystem.GetDirectories(path) Where Regex.IsMatch(f.Split("\").Last, "^[0-9 ]+$") Select f) 'Extract SDK version folder
          For Each sdk_folder In pathlist 'SDK versions is the same path?
            Try
              result = My.Computer.FileSystem.GetFiles(sdk_folder, FileIO.SearchOption.SearchAllSubDirectories, {"sqlcmd.exe"})
              ' A folder is accepted only when it holds exactly one sqlcmd.exe; folders that throw
              ' during the search, for example on access errors, are skipped.
              If result.Count = 1 Then
                sqlcmd_path = result.First
                GoTo DriveSearched
              End If
            Catch ex As Exception
              'Do nothing
            End Try
          Next
        End If
' Together with the two labels after it, this jumps out of all three loops as soon as a path is
' found.
DriveSearched: If sqlcmd_path <> "" Then GoTo ProgramFolderSearched
      Next
ProgramFolderSearched: If sqlcmd_path <> "" Then GoTo SearchDone
    Next
' Callers get this message instead of a path, so they must compare against it before running
' anything.
SearchDone: If sqlcmd_path = "" Then sqlcmd_path = "SQLCMD.EXE not found."

    Return sqlcmd_path
  End Function

  Public Function EncryptStringToBytes(ByVal stringToEncrypt As String, ByVal cipherString As String) As Byte()
    Dim tmpString As String = ""
    Dim bytesToEncrypt As Byte()
    Dim bytesKey As Byte()
    Dim bytesEncrypted As Byte()
    Dim i As Integer

    ' The key is repeated until it covers the input; with a 4-character key and 10 characters of
    ' input, two copies give 8, and the line below adds a third for 12.
    For i = 1 To Int(Len(stringToEncrypt) / Len(cipherString))
      tmpString = tmpString & cipherString
    Next
    If Len(stringToEncrypt) > Len(tmpString) Then tmpString = tmpString & cipherString 'Always add at least one char to be cut off at the end of the string

    bytesToEncrypt = StrToByteArray(stringToEncrypt)
    bytesKey = StrToByteArray(tmpString)
    ' ReDim takes an upper bound, so the array holds one more element than the input, and that
    ' last byte stays 0.
    ReDim bytesEncrypted(stringToEncrypt.Length)

    For i = 0 To stringToEncrypt.Length - 1 'Always add a trailing \0 character to the end of the string
      ' Sums reach at most 508, and Mod 255 keeps them within byte range.
      bytesEncrypted(i) = CByte((bytesToEncrypt(i) + bytesKey(i)) Mod 255)
    Next

    Return bytesEncrypted
  End Function

  Public Function DecryptBytesToString(ByVal bytesToDecrypt As Byte(), ByVal cipherString As String) As String
    Dim tmpString As String = ""
    Dim bytesKey() As Byte
    Dim bytesDecrypted() As Byte
    Dim i As Integer

    For i = 1 To bytesToDecrypt.Count() / Len(cipherString)
      tmpString = tmpString & cipherString
    Next
    If bytesToDecrypt.Count > Len(tmpString) Then tmpString = tmpString & cipherString 'Always add at least one char to be cut off at the end of the string

    bytesKey = StrToByteArray(tmpString)
    ' Drops the extra trailing byte written by EncryptStringToBytes.
    ReDim bytesDecrypted(bytesToDecrypt.Count() - 2)

    For i = 0 To bytesToDecrypt.Count() - 2 'Discard the trailing \0 character at the end of the string
      Try
        ' A negative difference makes CByte throw, so that byte becomes a question mark.
        bytesDecrypted(i) = CByte((bytesToDecrypt(i) - bytesKey(i)) Mod 255)
      Catch ex As Exception
        bytesDecrypted(i) = Asc("?")
      End Try
    Next

    ' The decrypted bytes are decoded with the system default code page, while StrToByteArray
    ' encodes as UTF-8.
    Return Encoding.Default.GetString(bytesDecrypted)
  End Function

  Public Function StrToByteArray(ByVal str As String) As Byte()
    Dim utf8 As New UTF8Encoding()
    Return utf8.GetBytes(str)
  End Function

  Public Function EncryptString(ByVal stringToEncrypt As String, ByVal cipherString As String) As String
    Dim tmpString As String = ""
    Dim tempStringToEncrypt As String = ""
    Dim i As Integer

    For i = 1 To Int(Len(stringToEncrypt) / Len(cipherString))
      tmpString = tmpString & cipherString
    Next
    If Len(stringToEncrypt) > Len(tmpString) Then tmpString = tmpString & cipherString

    For i = 1 To Len(stringToEncrypt)
      ' Mid positions are 1-based, so each character meets the key character at the same position.
      tempStringToEncrypt = tempStringToEncrypt & Chr(Asc(Mid(stringToEncrypt, i, 1)) + Asc(Mid(tmpString, i, 1)) Mod 255)
    Next

    Return tempStringToEncrypt
  End Function

  Public Function DecryptString(ByVal stringToDecrypt As String, ByVal cipherString As String) As String
    Dim tmpString As String = ""
    Dim tempStringToDecrypt As String = ""
    Dim i As Integer

    For i = 1 To Int(Len(stringToDecrypt) / Len(cipherString))
      tmpString = tmpString & cipherString
    Next
    If Len(stringToDecrypt) > Len(tmpString) Then tmpString = tmpString & cipherString

    For i = 1 To Len(stringToDecrypt)
      tempStringToDecrypt = tempStringToDecrypt & Chr(Asc(Mid(stringToDecrypt, i, 1)) - Asc(Mid(tmpString, i, 1)) Mod 255)
    Next

    Return tempStringToDecrypt
  End Function

  Public Sub AppendText(ByVal box As RichTextBox, ByVal text As String, ByVal color As Color)
    ' An empty selection at the end makes SelectionColor apply to the appended text; afterwards
    ' the colour is reset so later typing uses the box colour.
    box.SelectionStart = box.TextLength
    box.SelectionLength = 0
    box.SelectionColor = color
    box.AppendText(text)
    box.SelectionColor = box.ForeColor
  End Sub
End Module
