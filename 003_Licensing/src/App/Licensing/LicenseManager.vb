' Reads and advances a per-application license state kept in a config file through
' ConfigStore.magic, whose many positional arguments select which fields are read or written.
' ReadLicenseStatus maps the stored product fields and the FIRSTTIME value to a numeric status.
' CheckLicense decodes the stored state, shows LicenseDialog and compares the typed key with one
' derived from the stored value by GeneratePassword. On success it rewrites FIRSTTIME to
' WORKINGSTATE. SetConfigPath must run first because every call uses
' ConfigStore.LocalInstallFileName.
Option Strict Off
Option Explicit On

Namespace App.Licensing
Public Class LicenseManager

    ''' <summary>
    ''' Holds a routine name that error handlers set and ShowMessage appends as " in &lt;name&gt;";
    ''' callers clear it before showing an unrelated message.
    ''' </summary>
    Private ErrorLocation As String

    ''' <summary>
    ''' Status codes: 4 means no product type, 5 means the format flag is empty or differs from
    ''' AppName, 6 means the associated product is empty or differs, 2 means licensed or
    ''' WORKINGSTATE, 1 means NOFALSE, and 0 means YESTRUE, any unmatched value or an error.
    ''' </summary>
    Public Function ReadLicenseStatus(ByVal AppName As String, ByVal ProductCFGFile As String) As Short
        ' Rebuilds the file names from the current module path; it runs before On Error, so a
        ' failure here is not caught by the handler below.
        SetConfigPath(ConfigStore.PrgMngrModulePath)
        On Error GoTo WasError

        Dim FreeTrialStarted As String = ""
        Dim ProductType, AssociatedProduct As String
        Dim FileFormatFlag As String = ""
        AssociatedProduct = ""
        ProductType = ""
        Dim tmpAssociated As Object
        'if the FreeTrailStarted is YESTRUE then it indicates a fresh installation
        ' else if it has been changed to NOFALSE then check if now it is yestrue
        Call ConfigStore.magic("USE_CONFIG_FILE", "GET", ConfigStore.LocalInstallFileName, AppName, ProductCFGFile, _
                    "", FreeTrialStarted, FileFormatFlag, "", AssociatedProduct, "", ProductType, "", "", 0, _
                    "", "", "", "", "", "", "", "", "", "", "", "", "")
        ' The checks below read the variables passed in the GET call's positions, so they depend
        ' on that call filling them.
        If ProductType <> "" Then
            If FileFormatFlag <> "" Then
                If AppName = FileFormatFlag Then
                    If AssociatedProduct <> "" Then
                        ' Only the part before the first dot is compared, so "Prod.cfg" matches an
                        ' associated product of "Prod".
                        tmpAssociated = Split(ProductCFGFile, ".")
                        If UBound(tmpAssociated) >= 0 Then
                            If tmpAssociated(0) = AssociatedProduct Then
                                ' Single and multi licenses report 2 whatever the trial flag
                                ' holds.
                                If ProductType = "Multi License" Or ProductType = "Single License" Then
                                    ReadLicenseStatus = 2
                                ElseIf LCase(FreeTrialStarted) = "yestrue" Then
                                    ReadLicenseStatus = 0
                                ElseIf LCase(FreeTrialStarted) = "nofalse" Then
                                    ReadLicenseStatus = 1
                                ElseIf LCase(FreeTrialStarted) = "workingstate" Then
                                    ReadLicenseStatus = 2
                                End If
                            Else : ReadLicenseStatus = 6
                            End If
                        End If
                    Else : ReadLicenseStatus = 6
                    End If
                Else : ReadLicenseStatus = 5
                End If
            Else : ReadLicenseStatus = 5
            End If
        Else : ReadLicenseStatus = 4
        End If
' The normal path also falls through to this label; Err.Number is then 0 and the computed status
' is returned.
WasError:
        If Err.Number > 0 Then
            Return 0
        End If
        Return ReadLicenseStatus
    End Function

    ''' <summary>
    ''' Run once on first use. It stores the computer name in the field ReadStoredValue reads, then
    ''' moves FIRSTTIME from YESTRUE to NOFALSE.
    ''' </summary>
    Public Function MarkFirstTimeRun(ByVal AppName As String, ByVal ProductCFGFile As String) As Boolean
        On Error GoTo WasError

        Dim ComputerID As String

        ComputerID = Environ("COMPUTERNAME")
        Call ConfigStore.magic("USE_CONFIG_FILE", "PUT", ConfigStore.LocalInstallFileName, AppName, ProductCFGFile, _
                        "", "", "", "", "", "", "", "", "", 0, "", "", "", "", "", "", _
                        ComputerID, "", "", "", "", "", "")

        Call ConfigStore.magic("USE_CONFIG_FILE", "UPDATE", ConfigStore.LocalInstallFileName, AppName, ProductCFGFile, "FIRSTTIME=YESTRUE", "FIRSTTIME=NOFALSE", _
        "", "", "", "", "", "", "", 0, _
        "", "", "", "", "", "", "", "", "", "", "", "", "")

WasError:
        ' Cleared so that the failure message carries no routine name.
        ErrorLocation = ""
        If Err.Number > 0 Then
            ShowMessage("System has not been configured properly", "CM", MsgBoxStyle.Critical)
            Return False
        End If
        Return True
    End Function

    'Returns the numeric password
    Private Function ConvertAlphabetToNumeric(ByVal AlphaStr As String)

        On Error GoTo WasError

        Dim lNumStr, lSingleChar As String
        Dim ii As Int16

        lNumStr = ""
        For ii = 1 To Len(AlphaStr)
            lSingleChar = LCase(Mid(AlphaStr, ii, 1))
            Select Case lSingleChar
                Case "m", "c", "y"
                    lNumStr = lNumStr & "0"

                Case "a", "f", "u"
                    lNumStr = lNumStr & "1"

                Case "n", "g", "t"
                    lNumStr = lNumStr & "2"

                Case "i", "d", "q"
                    lNumStr = lNumStr & "3"

                Case "v", "b", "o"
                    lNumStr = lNumStr & "4"

                Case "s", "z", "l"
                    lNumStr = lNumStr & "5"

                Case "r", "j"
                    lNumStr = lNumStr & "6"

                Case "e", "w"
                    lNumStr = lNumStr & "7"

                Case "h", "x"
                    lNumStr = lNumStr & "8"

                Case "k", "p"
                    lNumStr = lNumStr & "9"
            End Select
        Next ii
        ConvertAlphabetToNumeric = lNumStr
WasError:
        ErrorLocation = "ConvertAlphabetToNumeric"
        If Err.Number > 0 Then
            Return ""
        End If
        Return ConvertAlphabetToNumeric
    End Function

    ''' <summary>
    ''' Takes the characters at positions 1, 3, 5, 7 and 9 of KeyStr, turns them into digits, turns
    ''' each digit back into a letter, then joins the two-digit character codes of the uppercased
    ''' letters.
    ''' </summary>
    Private Function GeneratePassword(ByVal KeyStr As String) As String
        Dim ii As Short
        Dim lNewString As String
        Dim lKeyChars As String = ""
        Dim lCordinate As String
        Dim lNewDateStr As Object

        lKeyChars = Mid(KeyStr, 1, 1) & Mid(KeyStr, 3, 1) & Mid(KeyStr, 5, 1) & Mid(KeyStr, 7, 1) & Mid(KeyStr, 9, 1)
        ' Runs before On Error, but ConvertAlphabetToNumeric has its own handler and returns "" on
        ' failure.
        lNewDateStr = ConvertAlphabetToNumeric(lKeyChars)

        On Error GoTo WasError

        lNewString = ""
        lCordinate = ""
        For ii = 1 To Len(CStr(lNewDateStr))
            Select Case CShort(Mid(CStr(lNewDateStr), ii, 1))
                Case 0
                    lNewString = lNewString & "v"
                Case 1
                    lNewString = lNewString & "g"
                Case 2
                    lNewString = lNewString & "o"
                Case 3
                    lNewString = lNewString & "u"
                Case 4
                    lNewString = lNewString & "m"
                Case 5
                    lNewString = lNewString & "a"
                Case 6
                    lNewString = lNewString & "n"
                Case 7
                    lNewString = lNewString & "s"
                Case 8
                    lNewString = lNewString & "r"
                Case 9
                    lNewString = lNewString & "i"
            End Select
        Next ii
        For ii = 1 To Len(lNewString)
            lCordinate = lCordinate & CStr(Asc(UCase(Mid(lNewString, ii, 1))))
        Next ii
        ' Moves the last digit to the front and drops the first and last. Five letters give ten
        ' digits, so the result is nine digits long. An empty string makes Mid's length -2, which
        ' raises an error, and the handler returns "".
        lCordinate = Right(lCordinate, 1) & Mid(lCordinate, 2, Len(lCordinate) - 2)
        GeneratePassword = lCordinate
WasError:
        ErrorLocation = "GeneratePassword"
        If Err.Number > 0 Then
            Return ""
        End If
        Return GeneratePassword
    End Function

    ''' <summary>
    ''' Reads the field in the same argument position that MarkFirstTimeRun's PUT filled with the
    ''' computer name.
    ''' </summary>
    Public Function ReadStoredValue(ByVal AppName As String, ByVal ProductFile As String) As String
        On Error GoTo WasError

        ReadStoredValue = ""
        Call ConfigStore.magic("USE_CONFIG_FILE", "GET", ConfigStore.LocalInstallFileName, AppName, ProductFile, _
        "", "", "", "", "", "", "", "", "", 0, _
        "", "", "", "", "", "", ReadStoredValue, "", "", "", "", "", "")

WasError:
        ErrorLocation = ""
        If Err.Number > 0 Then
            Return ""
        End If
        Return ReadStoredValue
    End Function

    Private Function ShowMessage(ByVal Msg As String, Optional ByRef Title As String = "", Optional ByRef ActionButtonGroup As MsgBoxStyle = MsgBoxStyle.OkOnly) As Int16

        ' Prefixes the location only when one is set, so an empty ErrorLocation leaves the message
        ' unchanged.
        If Len(ErrorLocation) > 0 Then
            ErrorLocation = " in " & ErrorLocation
        End If
        If IsNothing(ActionButtonGroup) And IsNothing(Title) Then
            Return MsgBox(Msg & ErrorLocation)
        ElseIf IsNothing(ActionButtonGroup) And Not IsNothing(Title) Then
            Return MsgBox(Msg & ErrorLocation, , Title)
        ElseIf Not IsNothing(ActionButtonGroup) And IsNothing(Title) Then
            Return MsgBox(Msg & ErrorLocation, ActionButtonGroup)
        Else : Return MsgBox(Msg & ErrorLocation, ActionButtonGroup, Title)
        End If
    End Function

    'run this module before accessing the file
    Public Sub SetConfigPath(ByVal FilePath As String)

        ' An empty path leaves the previously configured file names untouched.
        If FilePath <> "" Then
            ' Avoids a doubled separator: "C:\App" and "C:\App\" both give "C:\App\" followed by
            ' the file name.
            If Right(FilePath, 1) <> "\" Then
                ConfigStore.LocalInstallFileName = FilePath & "\" & ConfigStore.AppPasswordFile
                ConfigStore.MainStartINIfile = FilePath & "\" & ConfigStore.MainStartINIfilename
            Else
                ConfigStore.LocalInstallFileName = FilePath & ConfigStore.AppPasswordFile
                ConfigStore.MainStartINIfile = FilePath & ConfigStore.MainStartINIfilename
            End If
            ConfigStore.PrgMngrModulePath = FilePath
        End If

    End Sub

    ''' <summary>
    ''' Returns False once the state is or becomes WORKINGSTATE. It returns True when the key is
    ''' rejected, the dialog is cancelled or any error occurs. A decoded state matching none of the
    ''' three values leaves the default False.
    ''' </summary>
    Public Function CheckLicense(ByVal AppName As String, ByVal ConfigKey As String, ByVal MessageFilePath As String) As Boolean
        Dim LicenseNumber As Integer

        SetConfigPath(MessageFilePath)
        On Error GoTo WasError

        Dim ee As New LicenseDialog
        Dim StoredValue, EnteredPassword As String
        ' Pre-sized buffer passed to the GET; only its first LicenseNumber characters are
        ' decrypted.
        Dim ComputerID As String = Space(255)

        If System.IO.File.Exists(ConfigStore.LocalInstallFileName) Then
            Call ConfigStore.magic("USE_CONFIG_FILE", "GET", ConfigStore.LocalInstallFileName, _
                        AppName, ConfigKey, _
                        "", ComputerID, "", "", "", "", "", "", "", 0, _
                        "", "", "", "", "", "", "", "", "", "", "", "", "")
        Else
            ' A missing config file raises error 100, which the handler turns into True.
            Error 100
        End If
        ' Decryption happens only for a positive LicenseNumber; otherwise error 100 is raised and
        ' the result is True.
        If LicenseNumber > 0 Then
            EnteredPassword = ConfigStore.Decrypt(1, Left(ComputerID, LicenseNumber))
        Else
            Error 100
        End If

        'if the FreeTrailStarted is YESTRUE then it indicates a fresh installation
        ' else if it has been changed to NOFALSE then check if now it is yestrue
        If LCase(EnteredPassword) = "yestrue" Then
            ' Moves FIRSTTIME from YESTRUE to NOFALSE, so a later run takes the NOFALSE branch if
            ' no key is accepted now.
            MarkFirstTimeRun(AppName, ConfigKey)
            CheckLicense = True
            If ConfigStore.LicenseEdition = LicenseKind.Edition.Standard Then
                StoredValue = ReadStoredValue(AppName, ConfigKey)
                ' The Standard edition shows the stored value with its first and last characters
                ' repeated, so "ABC" appears as "AABCC".
                ee.KeyTextBox.Text = Left(StoredValue, 1) & StoredValue & Right(StoredValue, 1)
            Else
                ee.KeyTextBox.Text = ReadStoredValue(AppName, ConfigKey)
            End If
            ee.ShowDialog()
            ' DialogAccepted and EnteredKey are set by the dialog through ConfigStore, not
            ' returned by ShowDialog.
            If ConfigStore.DialogAccepted Then
                ' The expected key is derived from the unpadded stored value, not from the text
                ' shown in the dialog.
                If GeneratePassword(ReadStoredValue(AppName, ConfigKey)) = ConfigStore.EnteredKey Then
                    ' This replacement expects FIRSTTIME=YESTRUE. MarkFirstTimeRun has already
                    ' changed it to NOFALSE, so this text may no longer be found.
                    Call ConfigStore.magic("USE_CONFIG_FILE", "UPDATE", ConfigStore.LocalInstallFileName, AppName, ConfigKey, "FIRSTTIME=YESTRUE", _
                     "FIRSTTIME=WORKINGSTATE", "", "", "", "", "", "", "", 0, _
                     "", "", "", "", "", "", "", "", "", "", "", "", "")
                    CheckLicense = False
                Else
                    ErrorLocation = ""
                    ShowMessage("Invalid Password", "Warning", MsgBoxStyle.Critical)
                    CheckLicense = True
                End If
            Else : CheckLicense = True
            End If
        ElseIf LCase(EnteredPassword) = "nofalse" Then
            If ConfigStore.LicenseEdition = LicenseKind.Edition.Standard Then
                StoredValue = ReadStoredValue(AppName, ConfigKey)
                ee.KeyTextBox.Text = Left(StoredValue, 1) & StoredValue & Right(StoredValue, 1)
            Else
                ee.KeyTextBox.Text = ReadStoredValue(AppName, ConfigKey)
            End If
            ee.ShowDialog()
            If ConfigStore.DialogAccepted Then
                If GeneratePassword(ReadStoredValue(AppName, ConfigKey)) = ConfigStore.EnteredKey Then
                    ' Promotes a file in NOFALSE state to WORKINGSTATE, after which later checks
                    ' return False without showing the dialog.
                    Call ConfigStore.magic("USE_CONFIG_FILE", "UPDATE", ConfigStore.LocalInstallFileName, AppName, ConfigKey, "FIRSTTIME=NOFALSE", _
                     "FIRSTTIME=WORKINGSTATE", "", "", "", "", "", "", "", 0, _
                     "", "", "", "", "", "", "", "", "", "", "", "", "")
                    CheckLicense = False
                Else
                    ErrorLocation = ""
                    ShowMessage("Invalid Password", "Warning", MsgBoxStyle.Critical)
                    CheckLicense = True
                End If
            Else : CheckLicense = True
            End If
        ElseIf LCase(EnteredPassword) = "workingstate" Then
            CheckLicense = False
        End If
WasError:
        ' Runs on every path, including success, so the dialog reference is always released before
        ' returning.
        ee = Nothing
        If Err.Number > 0 Then
            Return True
        End If
        Return CheckLicense
    End Function

End Class
End Namespace
