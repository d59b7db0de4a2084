Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports SybeTia.CCLib.Helpers

Public Class IRFRegBatchExecutor

  Private Shared Property _RollbackOutputFolderPath As String = String.Empty

  Const createdKeyPrefix = ";IRF_CREATED_KEY:"

  Public Shared Property RollbackOutputFolderPath As String
    Get
      Return _RollbackOutputFolderPath
    End Get
    Set
      ' The folder must exist before GetAttributes can read it. Assign this property before
      ' ExecuteBatch or UpdateRecoveryHistory use the path.
      If Not Directory.Exists(Value)
        Directory.CreateDirectory(Value)
      End If

      Dim attributtes = System.IO.File.GetAttributes(Value)
      System.IO.File.SetAttributes(Value, attributtes Or FileAttributes.Hidden)

      _RollbackOutputFolderPath = Value
    End Set
  End Property

  Public Shared Sub ExecuteBatch(regFiles As IEnumerable(Of String))
    Dim executionRecovery As New Recovery

    Try
      For Each regFilePath In regFiles
        IRFInstance._ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_IN_PROGRESS, New Dictionary(Of String, String) From {{"TARGET_NAME", Path.GetFileNameWithoutExtension(regFilePath)}}))
        ExecuteRegFile(regFilePath, executionRecovery)
        IRFInstance._ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.TREATMENT_FINISHED)
        IRFInstance._ConsoleView.AddStep()
      Next

      ' This is reached only when every file succeeded. If any file or this export throws, the
      ' catch undoes the whole batch, since all files share one Recovery.
      ExportRecoveryFile(executionRecovery)

    Catch ex As Exception
      Rollback(executionRecovery)
      IRFInstance._ConsoleView.AddMessage(LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.EXECUTE_CANCELED_DURING_EXECUTION_MESSAGE, New Dictionary(Of String, String) From {{"ERROR_MESSAGE", ex.Message}}), Drawing.Color.Red)
    End Try

  End Sub

  Public Shared Sub UpdateRecoveryHistory(ByRef Recoveries As BindingList(Of Recovery))
    For Each file In Directory.GetFiles(RollbackOutputFolderPath, "*.reg", SearchOption.TopDirectoryOnly)

      Dim recoverInstance = ImportRecoveryFile(file)

      ' ID is the GUID from the file name, so repeated calls leave already listed runs alone.
      If recoverInstance IsNot Nothing AndAlso Not Recoveries.Any(Function(r) r.ID = recoverInstance.ID) Then
        ' Appends a list only if the recoverInstance is not already present
        Recoveries.Add(recoverInstance)
      End If

    Next

  End Sub

  Private Shared Sub ExecuteRegFile(filePath As String, ByRef recoverInstance As Recovery)

    ' Read as UTF-16, the encoding of Version 5.00 .reg files and of the recovery files this
    ' class writes.
    Dim lines = File.ReadAllLines(filePath, Text.Encoding.Unicode)
    Dim currentKeyPath As String = Nothing

    ' "logicalLine" will hold concatenated lines when there are line-continuations.
    Dim logicalLine As New Text.StringBuilder()
    Dim lineContinuation As Boolean = False

    Dim lineIndex = 0
    For Each rawLine In lines
      lineIndex += 1
      ' Shows the lineIndex
      IRFInstance._ConsoleView.AddMessage($"({lineIndex}/{lines.Length})", Drawing.Color.Gray)

      ' Remove trailing whitespace
      Dim currentLine As String = rawLine.TrimEnd()

      If Not lineContinuation Then
        ' If we’re not in the middle of a continuation, check if this line
        ' should be skipped (blank or comment).
        Dim trimmedCheck = currentLine.TrimStart()

        If trimmedCheck.Length = 0 Then Continue For
        If trimmedCheck.StartsWith(";") Then Continue For

        ' Start a fresh logicalLine
        logicalLine.Clear()
        logicalLine.Append(currentLine)

      Else
        ' We ARE in a continuation. Remove leading spaces from this line
        ' and append to the existing logicalLine.
        Dim strippedContinuation = System.Text.RegularExpressions.Regex.Replace(currentLine, "^\s+", "")
        logicalLine.Append(strippedContinuation)
      End If

      ' Check if the current line ends with a backslash (possibly with trailing spaces)
      If System.Text.RegularExpressions.Regex.IsMatch(currentLine, "\\\s*$") Then

        ' Remove the trailing backslash (and any whitespace before it)
        Dim temp As String = logicalLine.ToString()
        ' Only the final backslash is removed here, and the next line's leading whitespace is
        ' stripped when it is appended. So "hex:01,02,\" followed by "  03" joins to
        ' "hex:01,02,03".
        temp = System.Text.RegularExpressions.Regex.Replace(temp, "\s*\\\s*$", "")
        logicalLine.Clear()
        logicalLine.Append(temp)

        ' Mark that we expect another line to follow
        lineContinuation = True

      Else

        ' No backslash at end, so this ends the logical line
        lineContinuation = False

        ' Now process the fully concatenated logical line
        Dim finalLine As String = logicalLine.ToString().Trim()
        ' The joined text can still be empty, e.g. a line holding only a backslash followed by a
        ' blank line.
        If finalLine.Length = 0 OrElse finalLine.StartsWith(";") Then
          Continue For
        End If

        ' Check if it’s a key line, e.g. [HKEY_CURRENT_USER\Software\MyKey]
        If finalLine.StartsWith("[") AndAlso finalLine.EndsWith("]") Then

          currentKeyPath = finalLine.Trim("["c, "]"c)

          Dim permittedPrefixes As New List(Of String) From {
            "HKEY_CURRENT_USER\SOFTWARE\"
          }
          Dim ERROR_MESSAGE = LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.KEY_OUT_OF_PERMITED_ZONE, New Dictionary(Of String, String) From {{"TARGET_KEY", currentKeyPath}})

          ' The key must be longer than the prefix, so HKEY_CURRENT_USER\Software\ itself (27
          ' characters) is refused. A "[-HKEY_...]" delete section keeps its leading "-" and is
          ' refused here too, which throws and rolls back the batch.
          Dim isPermitted = False
          For Each permittedPrefix In permittedPrefixes
            ' Ensures insensitivity
            If currentKeyPath.StartsWith(permittedPrefix, StringComparison.OrdinalIgnoreCase) AndAlso
            currentKeyPath.Length > permittedPrefix.Length Then
              isPermitted = True
            End If
          Next

          If Not isPermitted Then
            Throw New ApplicationException(ERROR_MESSAGE)
          End If

        ElseIf currentKeyPath IsNot Nothing AndAlso finalLine.Contains("=") Then

          ' Splitting into at most two parts keeps any "=" inside the data.
          Dim parts = finalLine.Split({"="c}, 2)
          Dim rawValueName = parts(0).Trim() ' keep raw to detect bare "@"
          Dim valueName = rawValueName.Trim(""""c)

          ' Only a bare @ is the default value; a quoted "@" stays a named value called @.
          If rawValueName = "@" Then valueName = String.Empty ' default value
          Dim valueData = parts(1).Trim()

          ApplyRegistryChange(currentKeyPath, valueName, valueData, recoverInstance)
        End If
      End If
    Next

    ' If at the end of the file we still have lineContinuation = True,
    ' that means the file ended with a backslash on the last line.
    If lineContinuation Then
      Throw New FormatException("The .reg file ends with a line-continuation '\' but no following data.")
    End If

  End Sub


  ''' <summary>
  ''' Applies a single registry change (key path, value name, and value data).
  ''' </summary>
  ''' <param name="keyPath">The fully-qualified registry key path, e.g. "HKEY_CURRENT_USER\Software\MyKey".</param>
  ''' <param name="valueName">The registry value name. Use an empty string for the default value.</param>
  ''' <param name="valueData">The string representation of the data from the .reg file.</param>
  ''' <param name="recoverInstance">Recovery reference.</param>
  Private Shared Sub ApplyRegistryChange(keyPath As String, valueName As String, valueData As String, ByRef recoverInstance As Recovery)
    ' 1) Split the keyPath into root and subkey
    ' 2) Open/create the root
    Dim rootName = keyPath.Split("\"c)(0)
    ' The permitted-prefix check guarantees a backslash after the root, so this Substring always
    ' has a subkey part.
    Dim subKeyPath = keyPath.Substring(rootName.Length + 1)
    Dim root = GetRoot(rootName)

    If root Is Nothing Then
      Throw New ArgumentException("Unknown root: " & rootName)
    End If

    ' Is it a new reg? (doesn't have Sub-KEYs)
    Using existingKey As RegistryKey = root.OpenSubKey(subKeyPath, writable:=False)
      If existingKey Is Nothing Then
        recoverInstance.CreatedKeys.Add(keyPath)
      End If
    End Using

    ' 3) Create/Open the subkey
    Using regKey As RegistryKey = root.CreateSubKey(subKeyPath, True)
      ' Saves reg info as rollback
      Dim RecoveryInstance As New RecoveryAction With {.KeyPath = keyPath, .ValueName = If(valueName Is Nothing, String.Empty, valueName)}

      ' An empty name is passed as Nothing, which addresses the key's default value.
      Dim nameForRegistry As String = If(String.IsNullOrEmpty(RecoveryInstance.ValueName), Nothing, RecoveryInstance.ValueName)
      ' DoNotExpandEnvironmentNames keeps the raw REG_EXPAND_SZ text, so a restore writes back
      ' the %VAR% form and not its expanded result.
      Dim currentValue = regKey.GetValue(nameForRegistry, Nothing, RegistryValueOptions.DoNotExpandEnvironmentNames)
      If currentValue Is Nothing Then
        RecoveryInstance.Existed = False
      Else
        RecoveryInstance.Existed = True
        RecoveryInstance.OldValue = currentValue
        RecoveryInstance.OldKind = regKey.GetValueKind(nameForRegistry)
      End If

      ' The snapshot is pushed before ParseValue and SetValue run. A value that fails to parse
      ' or write is therefore still covered by a rollback, which just rewrites the unchanged old
      ' value.
      recoverInstance.RecoveryActions.Push(RecoveryInstance)

      ' If valueData is quoted text (REG_SZ), remove the quotes.
      ' For other types, parse them
      ' "=-" removes the value instead of writing it.
      If valueData = "-" Then
        regKey.DeleteValue(nameForRegistry, throwOnMissingValue:=False)
      Else
        Dim kind As RegistryValueKind
        Dim parsedData As Object = ParseValue(valueData, kind)
        regKey.SetValue(nameForRegistry, parsedData, kind)
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Parses the data from a .reg file value and determines the appropriate RegistryValueKind and object to store.
  ''' </summary>
  ''' <param name="valueData">Raw text after the "=" in the .reg file.</param>
  ''' <param name="kind">Output parameter for the RegistryValueKind.</param>
  ''' <returns>An object representing the registry value (string, int, etc.).</returns>
  Private Shared Function ParseValue(valueData As String, ByRef kind As RegistryValueKind) As Object

    ' If this is a string, e.g. "C:\192_168_0_1", but the openRegistry auto converts
    If valueData.StartsWith("""") AndAlso valueData.EndsWith("""") Then
      kind = RegistryValueKind.String
      ' Remove the outer quotes, then decode \\ and \" escapes
      Dim inner = If(valueData.Length >= 2, valueData.Substring(1, valueData.Length - 2), String.Empty)
      Return System.Text.RegularExpressions.Regex.Replace(inner, "\\([\\""])", "$1")
    End If

    ' Format: "dword:0000000f"
    ' Converts value to 4-byte integer
    ' 1. dword
    If valueData.StartsWith("dword:", StringComparison.OrdinalIgnoreCase) Then
      kind = RegistryValueKind.DWord
      Dim hexStr = valueData.Substring(6)
      ' Accepts up to 8 hex digits, and values above 7fffffff come back negative. For example,
      ' dword:ffffffff gives -1, which SetValue stores as DWORD 0xFFFFFFFF.
      Return Convert.ToInt32(hexStr, 16)
    End If

    ' 2. binary / hex(...)
    If valueData.StartsWith("hex(b):", StringComparison.OrdinalIgnoreCase) Then
      kind = RegistryValueKind.QWord
      Dim hexBytes = ParseHexBytes(valueData.Substring(7))
      ' Needs at least 8 bytes; fewer throws and cancels the batch. Bytes are little-endian,
      ' e.g. 01,00,00,00,00,00,00,00 is 1.
      Return BitConverter.ToInt64(hexBytes, 0)
    End If

    If valueData.StartsWith("hex(2):", StringComparison.OrdinalIgnoreCase) Then
      kind = RegistryValueKind.ExpandString
      Dim hexBytes = ParseHexBytes(valueData.Substring(7))
      Return System.Text.Encoding.Unicode.GetString(hexBytes).TrimEnd(vbNullChar)
    End If

    If valueData.StartsWith("hex(7):", StringComparison.OrdinalIgnoreCase) Then
      kind = RegistryValueKind.MultiString
      Dim hexBytes = ParseHexBytes(valueData.Substring(7))
      Dim decoded = Text.Encoding.Unicode.GetString(hexBytes)
      ' Trailing terminators vanish, e.g. "a\0b\0\0" yields {"a","b"}. Empty strings inside the
      ' list are dropped as well.
      Return decoded.Split({ChrW(0)}, StringSplitOptions.RemoveEmptyEntries)
    End If

    If valueData.StartsWith("hex:", StringComparison.OrdinalIgnoreCase) Then
      kind = RegistryValueKind.Binary
      Return ParseHexBytes(valueData.Substring(4))
    End If

    ' 3. Fallback (Possibly REG_EXPAND_SZ, REG_MULTI_SZ)
    kind = RegistryValueKind.String
    Return valueData
  End Function

  ''' <summary>
  ''' Splits a string of hex digits (optionally comma-separated or spaced) into bytes.
  ''' Handles Windows .reg line continuations (backslash + CRLF + optional whitespace).
  ''' </summary>
  ''' <param name="hexString">String containing hex digits (comma/space-separated allowed).</param>
  ''' <returns>Byte array of parsed hex values.</returns>
  Private Shared Function ParseHexBytes(hexString As String) As Byte()
    If hexString Is Nothing Then Throw New ArgumentNullException(NameOf(hexString))

    Dim s = hexString

    ' Handle Windows line continuations: backslash + optional spaces + CR/LF + optional spaces
    s = System.Text.RegularExpressions.Regex.Replace(s, "\\\s*(\r?\n)\s*", "", System.Text.RegularExpressions.RegexOptions.Singleline)

    ' Remove any other escapes & CR/LF
    s = s.Replace("\", "").Replace(vbCr, "").Replace(vbLf, "").Trim()

    ' Remove inline comments
    Dim commentIdx = s.IndexOf(";"c)
    If commentIdx >= 0 Then
      s = s.Substring(0, commentIdx).TrimEnd()
    End If

    ' "hex:" with nothing after it yields an empty byte array, i.e. a zero-length value.
    If s.Length = 0 Then Return Array.Empty(Of Byte)()

    Dim parts = s.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
    Dim bytes As New List(Of Byte)(parts.Length)

    For Each part In parts
      Dim t = part.Trim()
      If t.Length = 0 Then Continue For
      If t.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then
        t = t.Substring(2)
      End If

      ' Each comma-separated token is one byte of 1–2 hex digits with an optional 0x. For
      ' example, "0x1f" is 31 and "1ff" throws.
      If t.Length = 0 OrElse t.Length > 2 Then
        Throw New FormatException($"Invalid hex byte '{part}'. Expected 1–2 hex digits.")
      End If

      Dim b As Byte
      If Not Byte.TryParse(t, NumberStyles.HexNumber, CultureInfo.InvariantCulture, b) Then
        Throw New FormatException($"Invalid hex byte '{part}'.")
      End If

      bytes.Add(b)
    Next

    Return bytes.ToArray()
  End Function


  ''' <summary>
  ''' Returns the RegistryKey object for a given root name (e.g. "HKEY_CURRENT_USER").
  ''' </summary>
  Private Shared Function GetRoot(rootName As String) As RegistryKey
    Select Case rootName.ToUpper()
      Case "HKEY_CURRENT_USER"
        Return Registry.CurrentUser
      Case Else
        Return Nothing
    End Select
  End Function

  Public Shared Sub Rollback(ByRef recoverInstance As Recovery)
    IRFInstance._ConsoleView.AddMessage(LocalesManager.CurrentLocale.SECTIONS.TOOLS.ImportRegistryFiles.RECOVERY_STARTING_MESSAGE)

    Dim actionsCount = recoverInstance.RecoveryActions.Count
    Dim currIndex = actionsCount
    ' LIFO-Order (a Stack enumerates from its top, so index 0 is the latest action)
    While currIndex > 0
      IRFInstance._ConsoleView.AddMessage($"({actionsCount - currIndex}/{actionsCount})", Drawing.Color.Gray)
      Dim arrayZeroIndex = actionsCount - currIndex
      Dim recovery = recoverInstance.RecoveryActions.ElementAtOrDefault(arrayZeroIndex)
      Dim rootName As String = recovery.KeyPath.Split("\"c)(0)
      Dim subKeyPath As String = recovery.KeyPath.Substring(rootName.Length + 1)

      Using root As RegistryKey = GetRoot(rootName)

        ' An unknown root is skipped but still counts toward progress.
        If root Is Nothing Then
          ' Prox key
          currIndex -= 1
          Continue While
        End If

        ' CreateSubKey is used rather than OpenSubKey, so a value can be restored even if its
        ' key was removed since.
        Using keyHandle As RegistryKey = root.CreateSubKey(subKeyPath, True)

          ' If the key did NOT exist beforehand, remove the value.
          ' Otherwise Restore it/them To its/their Original state.
          Dim nameForRegistry As String = If(String.IsNullOrEmpty(recovery.ValueName), Nothing, recovery.ValueName)
          If recovery.Existed Then
            ' The value existed before, so restore
            keyHandle.SetValue(nameForRegistry, recovery.OldValue, recovery.OldKind)
          Else
            ' The value did NOT exist before, remove it
            Try
              keyHandle.DeleteValue(nameForRegistry, throwOnMissingValue:=False)
            Catch

            End Try
          End If
        End Using
      End Using
      currIndex -= 1
      IRFInstance._ConsoleView.AddStep()
    End While

    ' Delete the keys that was created by the file itself
    For Each kp In recoverInstance.CreatedKeys
      Try
        Dim root = kp.Split("\"c)(0)
        Dim sub_ = kp.Substring(root.Length + 1)

        Using rt = GetRoot(root)
          If rt Is Nothing Then Continue For

          Using ky = rt.OpenSubKey(sub_, False)
            If ky IsNot Nothing Then
              ' DeleteSubKeyTree also removes any subkeys and values added under this key after
              ' the run.
              Try : rt.DeleteSubKeyTree(sub_) : Catch : End Try
            End If
          End Using
        End Using
      Catch
      End Try
    Next


  End Sub

  Public Shared Sub ExportRecoveryFile(ByRef recoverInstance As Recovery)
    Using writeFile As New StreamWriter(recoverInstance.ToBackupFilePath(), False, System.Text.Encoding.Unicode)

      writeFile.WriteLine("Windows Registry Editor Version 5.00")

      ' Reverse gives push order, oldest first. ImportRecoveryFile pushes lines in file order,
      ' so the rebuilt stack has the same top as the original.
      For Each recovery In recoverInstance.RecoveryActions.Reverse()
        writeFile.WriteLine()
        writeFile.WriteLine("[" & recovery.KeyPath & "]")

        If recovery.Existed Then
          Dim valKey = If(String.IsNullOrEmpty(recovery.ValueName),
                          "@",
                          """" & recovery.ValueName & """")

          Select Case recovery.OldKind
            Case RegistryValueKind.String

              ' REG_SZ - string
              writeFile.WriteLine($"{valKey}=""{recovery.OldValue.ToString()}""")

            Case RegistryValueKind.DWord
              ' REG_DWORD 32-bits
              Dim v32 As Integer = CInt(recovery.OldValue)
              ' x8 writes the two's-complement bits, so -1 becomes ffffffff, which
              ' Convert.ToInt32 on import reads back as -1.
              writeFile.WriteLine($"{valKey}=dword:{v32.ToString("x8")}")

            Case RegistryValueKind.QWord
              ' REG_QWORD 64-bits
              Dim v64 As Long = CLng(recovery.OldValue)
              Dim bytes64 = BitConverter.GetBytes(v64)
              ' Byte order matches BitConverter.ToInt64 on import, e.g. 1 is written as
              ' 01,00,00,00,00,00,00,00.
              writeFile.WriteLine($"{valKey}=hex(b):" & String.Join(",", bytes64.Select(Function(b) b.ToString("x2"))))

            Case RegistryValueKind.ExpandString
              ' REG_EXPAND_SZ, null-terminated UTF-16
              Dim bytesExpand = Text.Encoding.Unicode.GetBytes(recovery.OldValue.ToString() & ChrW(0))
              writeFile.WriteLine($"{valKey}=hex(2):" & String.Join(",", bytesExpand.Select(Function(b) b.ToString("x2"))))

            Case RegistryValueKind.Binary
              ' REG_BINARY
              Dim bin As Byte() = DirectCast(recovery.OldValue, Byte())
              writeFile.WriteLine($"{valKey}=hex:" & String.Join(",", bin.Select(Function(b) b.ToString("x2"))))

            Case RegistryValueKind.MultiString
              ' REG_MULTI_SZ
              Dim arrStr As String() = DirectCast(recovery.OldValue, String())
              ' Each peace is null-terminated
              Dim sbMulti = String.Join(ChrW(0), arrStr) & ChrW(0) & ChrW(0)
              ' Necessary encodage UTF-16
              Dim bytesMulti = Text.Encoding.Unicode.GetBytes(sbMulti)
              writeFile.WriteLine($"{valKey}=hex(7):" & String.Join(",", bytesMulti.Select(Function(b) b.ToString("x2"))))

            Case Else
          End Select
        Else
          ' if existed = false
          Dim nameForRegistry As String = If(
            String.IsNullOrEmpty(recovery.ValueName),
            "@",
            """" & recovery.ValueName & """"
          )
          ' "=-" is .reg syntax for deleting a value. ImportRecoveryFile maps it back to Existed
          ' = False.
          writeFile.WriteLine($"{nameForRegistry}=-")
        End If
      Next
      ' Adds created keys
      If recoverInstance.CreatedKeys IsNot Nothing AndAlso recoverInstance.CreatedKeys.Count > 0 Then
        writeFile.WriteLine() ' leave a blank line for neatness
        ' Lines starting with ";" are comments to a .reg parser, so the created-key list doesn't
        ' change what the file applies.
        writeFile.WriteLine(";IRF_CREATED_KEYS_START")
        For Each kp In recoverInstance.CreatedKeys
          writeFile.WriteLine($"{createdKeyPrefix}{kp}")
        Next
        writeFile.WriteLine(";IRF_CREATED_KEYS_END")
      End If

    End Using
  End Sub


  Public Shared Function ImportRecoveryFile(regFilePath As String) As Recovery
    Dim RecoveryRollback As New Recovery

    Dim rawContent = Path.GetFileNameWithoutExtension(regFilePath).Split($"_")
    If rawContent.Length <> 2 Then Return Nothing

    ' Gets file time number
    Dim timeNumber As Long = 0, validNumber = long.TryParse(rawContent.First, timeNumber)
    If Not validNumber Then Return Nothing

    ' Gets Guid
    Dim validGuid = Guid.TryParse(rawContent.Last, RecoveryRollback.ID)
    If Not validGuid Then Return Nothing

    ' Gets time
    RecoveryRollback.StartTime = DateTime.FromFileTime(timeNumber)

    ' The groundwork is ready. Let’s find out what was done from the file.
    Dim lines = File.ReadAllLines(regFilePath, Text.Encoding.Unicode)
    Dim currentKeyPath As String = Nothing

    For Each rawLine In lines

      Dim trimmedStart = rawLine.TrimStart()
      ' This must come before the comment skip below, because these marker lines start with ";".
      ' The START and END marker lines don't match this prefix and fall through to that skip.
      If trimmedStart.StartsWith(createdKeyPrefix) Then
        Dim theRest = trimmedStart.Substring(createdKeyPrefix.Length).Trim()
        ' Adds key
        If theRest.Length > 0 Then
          RecoveryRollback.CreatedKeys.Add(theRest)
        End If
        Continue For
      End If

      Dim line = rawLine.Trim()
      If String.IsNullOrEmpty(line) _
      OrElse line.StartsWith(";") Then
        ' pass white lines
        Continue For
      End If

      ' Key
      If line.StartsWith("[") AndAlso line.EndsWith("]") Then
        currentKeyPath = line.Trim("["c, "]"c)

      ElseIf currentKeyPath IsNot Nothing AndAlso
           line.Contains("=") Then

        Dim parts = line.Split({"="c}, 2)
        Dim rawValName = parts(0).Trim()
        ' Determine if it is standard value(bare "@") or a named value
        ' Registro padrão é "@"
        ' outro é se for nomeado: "Name"
        Dim realValName = rawValName.Trim(""""c)
        If rawValName = "@" Then realValName = String.Empty

        ' (Valor antigo ou "-") do arquivo .reg \ RECOVERY export format
        Dim valData = parts(1).Trim()

        ' standard (REG_SZ): @="value"
        ' Name: "Name"="value"
        ' Define a RecoveryAction
        Dim Undo As New RecoveryAction With {.KeyPath = currentKeyPath, .ValueName = realValName}
        If valData = "-" Then
          ' Didn’t exist before
          Undo.Existed = False
          Undo.OldValue = Nothing
          ' Only a placeholder; rollback and export read OldKind only when Existed is True.
          Undo.OldKind = RegistryValueKind.String

        ElseIf valData.StartsWith("""") AndAlso valData.EndsWith("""") Then
          ' Strings (REG_SZ, REG_EXPAND_SZ)
          Undo.Existed = True
          Undo.OldKind = RegistryValueKind.String
          Undo.OldValue = valData.Trim(""""c)

        ElseIf valData.StartsWith("dword:", StringComparison.OrdinalIgnoreCase) Then
          ' REG_DWORD
          Undo.Existed = True
          Undo.OldKind = RegistryValueKind.DWord
          Undo.OldValue = Convert.ToInt32(valData.Substring(6), 16)

        ElseIf valData.StartsWith("hex(b):", StringComparison.OrdinalIgnoreCase) Then
          ' REG_QWORD
          Undo.Existed = True
          Undo.OldKind = RegistryValueKind.QWord
          Dim bytes64 = ParseHexBytes(valData.Substring(7))
          Undo.OldValue = BitConverter.ToInt64(bytes64, 0)

        ElseIf valData.StartsWith("hex(2):", StringComparison.OrdinalIgnoreCase) Then
          ' REG_EXPAND_SZ
          Undo.Existed = True
          Undo.OldKind = RegistryValueKind.ExpandString
          Dim bytes = ParseHexBytes(valData.Substring(7))
          Undo.OldValue = System.Text.Encoding.Unicode.GetString(bytes).TrimEnd(ChrW(0))

        ElseIf valData.StartsWith("hex(7):", StringComparison.OrdinalIgnoreCase) Then
          ' REG_MULTI_SZ
          Undo.Existed = True
          Undo.OldKind = RegistryValueKind.MultiString
          Dim bytesM = ParseHexBytes(valData.Substring(7))
          Dim decoded = System.Text.Encoding.Unicode.GetString(bytesM)
          Undo.OldValue = decoded.Split({ChrW(0)}, StringSplitOptions.RemoveEmptyEntries)

        ElseIf valData.StartsWith("hex:", StringComparison.OrdinalIgnoreCase) Then
          ' REG_BINARY
          Undo.Existed = True
          Undo.OldKind = RegistryValueKind.Binary
          Undo.OldValue = ParseHexBytes(valData.Substring(4))

        Else
          ' Fallback to String
          Undo.Existed = True
          Undo.OldKind = RegistryValueKind.String
          Undo.OldValue = valData
        End If

        RecoveryRollback.RecoveryActions.Push(Undo)
      End If
    Next

    Return RecoveryRollback
  End Function


  ''' <summary>
  ''' State of one value just before one change. OldValue and OldKind hold data only when Existed
  ''' is True.
  ''' </summary>
  Public Class RecoveryAction
    Public Property KeyPath() As String
    Public Property ValueName() As String
    Public Property OldValue() As Object
    Public Property OldKind() As RegistryValueKind
    Public Property Existed() As Boolean
  End Class

  ''' <summary>
  ''' One run of a batch. ID and StartTime make up the recovery file name, and RecoveryActions is
  ''' a stack so the last change comes off first.
  ''' </summary>
  Public Class Recovery

    Public Property ID() As Guid = Guid.NewGuid
    Public Property StartTime() As DateTime = DateTime.Now
    Public Property RecoveryActions() As New Stack(Of RecoveryAction)
    ''' <summary>
    ''' Case-insensitive like registry key names, so one key written in two casings is listed
    ''' once.
    ''' </summary>
    Public Property CreatedKeys As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Property DisplayText() As String
      Get
        Return $"{StartTime} ({RecoveryActions.Count})"
      End Get
    End Property

    Public Function ToBackupFilePath() As String
      ' ToFileTime converts local time to a UTC file time, and FromFileTime on import converts
      ' it back, so StartTime round-trips through the file name.
      Return Path.Combine(RollbackOutputFolderPath, $"{StartTime.ToFileTime()}_{ID}.reg")
    End Function

  End Class

End Class
