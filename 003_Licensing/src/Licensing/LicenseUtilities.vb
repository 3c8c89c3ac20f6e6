' Activates a product or a single module's license and keeps the shared state and helpers around
' that work. The activation functions read fields from an encrypted license file and from an
' encrypted license key, then compare the item name and major version, and for machine-bound
' license types also the computer name and the valid-from date. On a match they rewrite the
' license file and a separate trial file. Every file and key passes through TransformText, so all
' readers and writers depend on the one key pair from GetCryptoKeys. The public fields (file
' names, DataDirectory, LogFilePath, KeySalt, ProductName and others) must be set before
' ActivateProduct or ActivateModule runs, because paths and salt are read from them rather than
' passed in. Alongside sit month/day/year date helpers, directory-search helpers, two e-mail
' checks, rich-text append helpers and a plain-text log writer.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Globalization
Imports System.DirectoryServices
Imports System.Text.RegularExpressions

Namespace Licensing
''' <summary>
''' A VB module, so every member is shared across the process; the public fields act as global state
''' that the activation functions, readers and log writer all read and write.
''' </summary>
Module LicenseUtilities

    ''' <summary>
    ''' Selects which form of the computer name GetComputerName returns; only NetBiosName and
    ''' FullyQualifiedName produce a value, and every other member yields an empty string.
    ''' </summary>
    Public Enum ComputerNameKind
        NetBiosName = 0
        ShortDomainName = 1
        PhysicalHostName = 2
        FullyQualifiedName = 3
        DnsHostName = 4
        AlternateHostName = 5
        LocalMachineName = 6
        DomainHostName = 7
        ServerHostName = 8
    End Enum

    Private Structure DateParts
        Dim Year As Integer
        Dim Month As Integer
        Dim Day As Integer
        Dim Hour As Integer
        Dim Minute As Integer
        Dim Second As Integer
        Dim Millisecond As Integer
        Dim Ticks As Integer
    End Structure


    ''' <summary>
    ''' Licensed is an alias with the same value as SingleUser (2), so the two compare equal and a
    ''' Select over this enum cannot tell them apart.
    ''' </summary>
    Public Enum LicenseType
        Unlicensed = 0
        Evaluation = 1
        SingleUser = 2
        Nfr = 3
        MultiUser = 4
        Consulting = 5
        Free = 6
        Licensed = SingleUser
    End Enum

    Public IsActivated As Boolean
    Public CurrentLicenseType As String
    Public IsOffline As Boolean
    Public IsRegistered As Boolean
    Public ValidityDays As Short
    Public EvaluationDays As Short
    Public IsLicenseValid As Boolean
    Public LicenseKey As String
    ''' <summary>
    ''' Set by SetDataDirectory; both license writers join it with a backslash and ModuleFileName to
    ''' find the trial file.
    ''' </summary>
    Public DataDirectory As String
    Public SupportAddress As String
    ''' <summary>
    ''' Built by SetDataDirectory from the directory and LicenseFileName at the moment of that call.
    ''' </summary>
    Public LicenseFilePath As String
    ''' <summary>
    ''' The encrypted license file that both activation functions and GetActivationId read, and that
    ''' WriteProductLicenseFile and WriteModuleLicenseFile overwrite; built by SetDataDirectory.
    ''' </summary>
    Public ConfigFilePath As String
    Public IsEvaluationCopy As Boolean
    Public CustomerName As String
    Public ModuleDataPath As String
    ''' <summary>
    ''' ConfigFileName and LicenseFileName must be set before SetDataDirectory, because it copies
    ''' their current values into the paths; changing them later does not update the paths.
    ''' </summary>
    Public ConfigFileName As String
    Public LicenseFileName As String
    Public ModuleFileName As String
    Private Const DefaultActionType As Short = 1
    ''' <summary>
    ''' Replaced with a new LicenseManager on each ActivateProduct or ActivateModule call.
    ''' ShowMismatchMessage and GetActivationId ask it whether licensing is module based, so
    ''' GetActivationId needs an activation call to have run first; without one the call on Nothing
    ''' throws, and its Catch returns an empty string.
    ''' </summary>
    Private activeLicenseManager As LicenseManager
    ''' <summary>
    ''' Delimiter between fields in decrypted license text. The parsers split on its first character
    ''' only (CChar), while several Trim calls use a literal '|', so this value and those literals
    ''' have to stay the same character.
    ''' </summary>
    Public FieldSeparator As String = "|"

    Public ProductName As String
    Public ProductEdition As String
    Public ProductVersion As String
    Public ModuleName As String
    Public ReleaseLabel As String
    ''' <summary>
    ''' Set at the end of both activation functions by casting the returned LicenseType, so the
    ''' numeric value carries over unchanged into the ActivationResult type.
    ''' </summary>
    Public CurrentLicenseStatus As LicenseManager.ActivationResult
    ''' <summary>
    ''' Appended to the key text before decryption in both activation functions, so a key is only
    ''' read correctly with the salt it was paired with.
    ''' </summary>
    Public KeySalt As String
    Public LicenseReference As String
    Public ProductCode As String
    Public ReportHeader As String
    ''' <summary>
    ''' Optional callback; when it is set, both activation functions invoke it after a name and
    ''' major-version match, passing the resulting type and NotifyOnChange.
    ''' </summary>
    Public LicenseStatusChanged As LicenseManager.LicenseActivatedHandler
    Public PendingMessages As List(Of String) = New List(Of String)
    Public LogFilePath As String
    Private MaxLocaleDataLength As Short = 260      'Maximum length of locale data
    Private LocaleDateSeparator As Short = 29       'Date separator
    Private LocaleTimeSeparator As Short = 30       'Time separator
    Private LocaleUserDefault As Short = 1024       'User default locale
    Public Const LogLineWidth As Short = 90
    ''' <summary>
    ''' Passed through as the second argument each time LicenseStatusChanged is invoked.
    ''' </summary>
    Public NotifyOnChange As Boolean

    Public Declare Auto Function GetLocaleInfo Lib "kernel32.dll" Alias "GetLocaleInfo" _
      (ByVal Locale As Integer,
      ByVal LCType As Integer,
      ByVal lpLCData As System.Text.StringBuilder,
      ByVal cchData As Integer) As Integer

    'Dev: BE CONSISTANT IN ORDER
    Public Sub GetCryptoKeys(ByRef Key As String, ByRef iV As String)

        ' TransformText encodes both strings as UTF-8 and passes the bytes to TripleDesCipher as
        ' key and IV. Every license file, key and trial file in this module is encrypted or
        ' decrypted with this pair, so changing either value leaves previously written files and
        ' issued keys unreadable.
        Key = "REPLACE_WITH_24_CHAR_KEY"
        iV = "IV_8CHAR"

    End Sub

    ''' <summary>
    ''' Builds ConfigFilePath and LicenseFilePath by joining the directory and the two file names,
    ''' adding a backslash only when the directory lacks a trailing one; for example 'C:\Data' and
    ''' 'lic.cfg' give 'C:\Data\lic.cfg', and so does 'C:\Data\'. An empty name leaves all three
    ''' fields as they were.
    ''' </summary>
    Public Sub SetDataDirectory(ByVal LocationName As String) 'Location of the license files.
        If LocationName <> "" Then
            If Not LocationName.EndsWith("\") Then
                ConfigFilePath = LocationName & "\" & ConfigFileName
                LicenseFilePath = LocationName & "\" & LicenseFileName
            Else
                ConfigFilePath = LocationName & ConfigFileName
                LicenseFilePath = LocationName & LicenseFileName
            End If
            DataDirectory = LocationName
        End If

    End Sub

    ''' <summary>
    ''' Reports the outcome code chosen by ActivateProduct or ActivateModule. Code 0 only logs, 1 (a
    ''' successful match) does nothing, 2 reports a key for another item or an invalid key, 3 a
    ''' major-version mismatch and 4 a computer-name mismatch; any other code shows 'Unknown.'. Each
    ''' message is written to the log before its box is shown, and the box blocks until the user
    ''' closes it.
    ''' </summary>
    Private Sub ShowMismatchMessage(ByVal mismatchType As Short, ByRef moduleTitle As String, Optional ByVal licensedComputer As String = "", Optional ByVal product As String = "", Optional ByVal licKeyMajVer As String = "", Optional ByVal licKeyMinVer As String = "", Optional ByVal actMajVer As String = "", Optional ByVal actMinVer As String = "")

        Dim computerName As String
        Dim caption As String = String.Empty
        computerName = String.Empty
        Dim licKeyVersion As String
        Dim actualVersion As String

        ' Module wording is used only when the manager is module based and a title was given.
        ' ActivateProduct passes an empty title, so it always takes the product branch;
        ' ActivateModule passes the module name.
        If activeLicenseManager.IsModuleBased() And Not String.IsNullOrEmpty(moduleTitle) Then
            caption = moduleTitle
            Select Case mismatchType
                Case 0
                    ' Err.Number is the current VB error state; both activation functions clear it
                    ' on entry, so it is normally 0 in these log lines.
                    WriteLog(LogFilePath, Err.Number, "This module is already activated " & moduleTitle & " ", "mMain-FennodexStartModule", "ShowMismatchMsgBox")
                Case 1
                    'Do nothing
                Case 2
                    ' product holds the name read from the key; when the key yielded no name, the
                    ' case is reported as an invalid key instead.
                    If Not String.IsNullOrEmpty(product) Then
                        WriteLog(LogFilePath, Err.Number, "This license key is for the module '" & product & "' only." & vbCrLf & _
                            "Contact technical support (support@licensing-desk.example) with the module name and version to receive a new license key", "mMain-FennodexStartModule", "ShowMismatchMsgBox")
                        MessageBox.Show("This license key is for the module '" & product & "' only." & vbCrLf & _
                            "Contact technical support (support@licensing-desk.example) with the module name and version to receive a new license key.", caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        WriteLog(LogFilePath, Err.Number, "Invalid license key." & vbCrLf & _
                            "Contact technical support (support@licensing-desk.example) with module name and version to receive the correct license key.", "mMain-FennodexStartModule", "ShowMismatchMsgBox")
                        MessageBox.Show("Invalid license key." & vbCrLf & _
                            "Contact technical support (support@licensing-desk.example) with module name and version to receive the correct license key.", caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Case 3
                    ' Versions are shown as major.minor; for example key parts 3 and 1 against
                    ' installed 4 and 0 show '3.1' against '4.0', although only the major parts
                    ' were compared.
                    licKeyVersion = licKeyMajVer & "." & licKeyMinVer
                    actualVersion = actMajVer & "." & actMinVer
                    WriteLog(LogFilePath, Err.Number, "The module version (" & actualVersion & ") does not match with the one in the license key (" & _
                        licKeyVersion & "). Verify the module version and insert the correct license key." & vbCrLf & _
                        "For any other issues, contact technical support (support@licensing-desk.example) with module name and version to receive the correct license key.", "mMain-FennodexStartModule", "ShowMismatchMsgBox")
                    MessageBox.Show("The module version (" & actualVersion & ") does not match with the one in the license key (" & _
                        licKeyVersion & "). Verify the module version and insert the correct license key." & vbCrLf & _
                        "For any other issues, contact technical support (support@licensing-desk.example) with module name and version to receive the correct license key.", caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Case 4
                    ' Shows the fully qualified name, although the activation check also accepts
                    ' the NetBIOS name or the activation id stored in the license file.
                    computerName = CStr(GetComputerName(ComputerNameKind.FullyQualifiedName))
                    WriteLog(LogFilePath, Err.Number, "The Computer Name (" & computerName & ") does not match with the one in the license key. Verify the computer name and insert the correct license key." & vbCrLf & _
                        "For any other issues, contact technical support (support@licensing-desk.example) with the new full computer name to receive the correct license key.", "mMain-FennodexStartModule", "ShowMismatchMsgBox")
                    MessageBox.Show("The Computer Name (" & computerName & ") does not match with the one in the license key. Verify the computer name and insert the correct license key." & vbCrLf & vbCrLf & _
                        "For any other issues, contact technical support (support@licensing-desk.example) with the new full computer name to receive the correct license key.", caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Else
                    MessageBox.Show("Unknown.", caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Select
        Else
            ' ProductName is the caption in this branch, so it should be set before any activation
            ' call.
            caption = ProductName
            Select Case mismatchType
                Case 0
                    ' Code 0 is written to the log only; no message box appears.
                    WriteLog(LogFilePath, Err.Number, "The product is already activated " & caption & ".", "mMain-FennodexStartModule", "ShowMismatchMsgBox")
                Case 1
                    'Do nothing
                Case 2
                    If Not String.IsNullOrEmpty(product) Then
                        WriteLog(LogFilePath, Err.Number, "This license key is for the product '" & product & "' only." & vbCrLf & _
                        "Contact technical support (support@licensing-desk.example) with the product name and version to receive a new license key.", "mMain-FennodexStartModule", "ShowMismatchMsgBox")
                        MessageBox.Show("This license key is for the product '" & product & "' only." & vbCrLf & _
                        "Contact technical support (support@licensing-desk.example) with the product name and version to receive a new license key.", caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        WriteLog(LogFilePath, Err.Number, "Invalid license key." & vbCrLf & _
                            "Contact technical support (support@licensing-desk.example) with product name and version to receive the correct license key.", "mMain-FennodexStartModule", "ShowMismatchMsgBox")
                        MessageBox.Show("Invalid license key." & vbCrLf & _
                            "Contact technical support (support@licensing-desk.example) with product name and version to receive the correct license key.", caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Case 3
                    licKeyVersion = licKeyMajVer & "." & licKeyMinVer
                    actualVersion = actMajVer & "." & actMinVer
                    WriteLog(LogFilePath, Err.Number, "The product version (" & actualVersion & ") does not match with the one in the license key (" & _
                        licKeyVersion & "). Verify the product version and insert the correct license key." & vbCrLf & _
                        "For any other issues, contact technical support (support@licensing-desk.example) with product name and version to receive the correct license key.", "mMain-FennodexStartModule", "ShowMismatchMsgBox")
                    MessageBox.Show("The product version (" & actualVersion & ") does not match with the one in the license key (" & _
                        licKeyVersion & "). Verify the product version and insert the correct license key." & vbCrLf & _
                        "For any other issues, contact technical support (support@licensing-desk.example) with product name and version to receive the correct license key.", caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Case 4
                    ' Same computer-name report as the module branch, with ProductName as caption.
                    computerName = CStr(GetComputerName(ComputerNameKind.FullyQualifiedName))
                    WriteLog(LogFilePath, Err.Number, "The Computer Name (" & computerName & ") does not match with the one in the license key. Verify the computer name and insert the correct license key." & vbCrLf & _
                    "For any other issues, contact technical support (support@licensing-desk.example) with the new full computer name to receive the correct license key.", "mMain-FennodexStartModule", "ShowMismatchMsgBox")
                    MessageBox.Show("The Computer Name (" & computerName & ") does not match with the one in the license key. Verify the computer name and insert the correct license key." & vbCrLf & vbCrLf & _
                        "For any other issues, contact technical support (support@licensing-desk.example) with the new full computer name to receive the correct license key.", caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Else
                    MessageBox.Show("Unknown.", caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Overwrites ConfigFilePath with FileContent exactly as given; ActivateProduct passes the key
    ''' text as received, without KeySalt. There is no Try here, so an I/O error propagates up
    ''' through ActivateProduct to its caller, with the license file possibly already replaced.
    ''' </summary>
    Private Sub WriteProductLicenseFile(ByVal actnType As Short, ByVal FileContent As String, Optional ByVal strProductName As String = "", Optional ByVal EvPeriod As Short = 0)

        Dim objWriter As New System.IO.StreamWriter(ConfigFilePath)
        objWriter.Write(FileContent)
        objWriter.Close()

        'Update trial info
        Dim strPCfgFilePath As String
        ' Only action 1 touches the trial file; ActivateProduct always passes 1 when the key
        ' matched.
        If actnType = 1 Then
            strPCfgFilePath = DataDirectory & "\" & ModuleFileName
            Dim objWriter0 As System.IO.StreamWriter
            Dim TrdVal As String = ""

            ' Every field starts with FieldSeparator, so the record begins with one; for example a
            ' 30-day period and name 'X' give
            ' '|[EVALUATIONPERIOD]=[30]|[PRODUCTNAME]=[X]|[ALWAYSRUN]=[NO]|...'.
            TrdVal &= FieldSeparator & "[EVALUATIONPERIOD]=[" & EvPeriod & "]"
            TrdVal &= FieldSeparator & "[PRODUCTNAME]=[" & strProductName & "]"
            TrdVal &= FieldSeparator & "[ALWAYSRUN]=[" & "NO" & "]"
            TrdVal &= FieldSeparator & "[CUSTOMERNAME]=[" & "" & "]"
            TrdVal &= FieldSeparator & "[ORIGINAL]=[" & "NO" & "]"

            ' The whole trial file is replaced rather than merged, and its content is encrypted
            ' with mode 0 before writing.
            objWriter0 = New System.IO.StreamWriter(strPCfgFilePath)
            objWriter0.Write(TransformText(0, TrdVal))
            objWriter0.Close()
        End If

        strPCfgFilePath = Nothing

    End Sub

    ''' <summary>
    ''' Splices one module's section from a new key into the existing license file. It decrypts both
    ''' the file and FileContent, cuts the text between '[MODULE name START]' and '[MODULE name
    ''' END]' out of each, swaps the old section for the new one, re-encrypts and rewrites
    ''' ConfigFilePath. With action 1 it then repeats the swap in the trial file, putting a fresh
    ''' trial record in place of the old values. Any exception, including a missing file or marker,
    ''' is logged and not rethrown.
    ''' </summary>
    Private Sub WriteModuleLicenseFile(ByVal actnType As Short, ByVal FileContent As String, Optional ByVal strModuleName As String = "", Optional ByVal EvPeriod As Short = 0)
        Dim intStartIndex As Integer
        Dim intEndIndex As Integer
        Dim objFS As FileStream
        Dim ENCFileContent As String
        Dim strENCModuleValues As String
        Dim strPCfgFilePath As String
        Dim strNewENCModuleVal As String

        Try

            'Open the license file and read the contents of file.
            objFS = File.OpenRead(ConfigFilePath)
            Dim objReader As StreamReader
            objReader = New StreamReader(objFS)
            ENCFileContent = objReader.ReadToEnd
            objReader.Close()
            objFS.Close()

            'Get decrypted contents.
            ENCFileContent = TransformText(1, ENCFileContent)

            'Get Old Module Values from the file.
            intStartIndex = (ENCFileContent.IndexOf("[MODULE " & strModuleName & " START]")) + _
                            ("[MODULE " & strModuleName & "START]").Length + 2 'Length of constant 2
            ' The start offset is the START marker's index plus the length of the marker text
            ' without the space before START, plus 2. For name 'A', '[MODULE A START]' is 16
            ' characters and '[MODULE ASTART]' is 15, so the slice starts 17 past the marker's
            ' index: past the marker and past the separator after it. The end is the last END
            ' marker, so the slice is the section body plus its trailing separator. If a marker is
            ' missing, IndexOf gives -1 and the slice lands elsewhere or Substring throws into the
            ' Catch.
            intEndIndex = ENCFileContent.LastIndexOf("[MODULE " & strModuleName & " END]")
            'Old Module Values
            strENCModuleValues = ENCFileContent.Substring(intStartIndex, intEndIndex - intStartIndex)
            ' Trim strips separators at both ends. The rebuild below adds exactly one back on each
            ' side, so the stored file must have exactly one separator around the body for Replace
            ' to find it.
            strENCModuleValues = strENCModuleValues.Trim("|"c)

            'Get decrypted values of the REGISTERED VALUES.
            FileContent = TransformText(1, FileContent)
            ' Same slicing on the decrypted key text, so the key must carry a section with the
            ' same module name.
            intStartIndex = (FileContent.IndexOf("[MODULE " & strModuleName & " START]")) + _
                            ("[MODULE " & strModuleName & "START]").Length + 2  'Length of constant 2
            intEndIndex = FileContent.LastIndexOf("[MODULE " & strModuleName & " END]")
            'New Module Values
            strNewENCModuleVal = FileContent.Substring(intStartIndex, intEndIndex - intStartIndex)
            strNewENCModuleVal = strNewENCModuleVal.Trim("|"c)

            'Write to file. Replace strENCModuleValues with strNewENCModuleVal
            Dim objWriter As New System.IO.StreamWriter(ConfigFilePath)
            ' String.Replace swaps every occurrence of the exact old section text. If the file's
            ' section had extra separators that Trim removed, no match is found and the file is
            ' re-encrypted with its content unchanged.
            FileContent = ENCFileContent.Replace("[MODULE " & strModuleName & " START]" & FieldSeparator & _
                strENCModuleValues & FieldSeparator & "[MODULE " & strModuleName & " END]", "[MODULE " & strModuleName & _
                " START]" & FieldSeparator & strNewENCModuleVal & FieldSeparator & "[MODULE " & strModuleName & " END]")
            ' Re-encrypted with mode 0 so ReadWriteModuleLicense can decrypt it with mode 1 later.
            FileContent = TransformText(0, FileContent)
            objWriter.Write(FileContent)
            objWriter.Close()

            ' For action 1 the trial file is read first, so it must already exist and contain this
            ' module's section.
            If actnType = 1 Then
                strPCfgFilePath = DataDirectory & _
                    "\" & ModuleFileName

                'Update trial info
                Dim objWriter0 As System.IO.StreamWriter
                Dim TrdVal As String = ""

                ' Built as in WriteProductLicenseFile but with a module name field. The leading
                ' separator is trimmed off below, before splicing, so the section gets exactly one
                ' separator on each side.
                TrdVal &= FieldSeparator & "[EVALUATIONPERIOD]=[" & EvPeriod & "]"
                TrdVal &= FieldSeparator & "[MODULENAME]=[" & strModuleName & "]"
                TrdVal &= FieldSeparator & "[ALWAYSRUN]=[" & "NO" & "]"
                TrdVal &= FieldSeparator & "[CUSTOMERNAME]=[" & "" & "]"
                TrdVal &= FieldSeparator & "[ORIGINAL]=[" & "NO" & "]"

                ' OpenRead throws when the trial file is missing. The Catch logs it, and the
                ' license file written above stays as written.
                objFS = File.OpenRead(strPCfgFilePath)
                objReader = New StreamReader(objFS)
                ENCFileContent = objReader.ReadToEnd
                objReader.Close()
                objFS.Close()

                'Get decrypted contents.
                ENCFileContent = TransformText(1, ENCFileContent)

                'Get Old Module Values from the file.
                intStartIndex = (ENCFileContent.IndexOf("[MODULE " & strModuleName & " START]")) + _
                                ("[MODULE " & strModuleName & "START]").Length + 2 'Length of constant 2

                intEndIndex = ENCFileContent.LastIndexOf("[MODULE " & strModuleName & " END]")
                'Old Module Values
                strENCModuleValues = ENCFileContent.Substring(intStartIndex, intEndIndex - intStartIndex)
                strENCModuleValues = strENCModuleValues.Trim("|"c)

                'New Module Values
                strNewENCModuleVal = TrdVal
                strNewENCModuleVal = strNewENCModuleVal.Trim("|"c)

                'Write to file. Replace strENCModuleValues with strNewENCModuleVal
                ENCFileContent = ENCFileContent.Replace("[MODULE " & strModuleName & " START]" & FieldSeparator & _
                                    strENCModuleValues & FieldSeparator & "[MODULE " & strModuleName & " END]", _
                                    "[MODULE " & strModuleName & " START]" & FieldSeparator & strNewENCModuleVal & _
                                    FieldSeparator & "[MODULE " & strModuleName & " END]")

                objWriter0 = New System.IO.StreamWriter(strPCfgFilePath)
                objWriter0.Write(TransformText(0, ENCFileContent))
                objWriter0.Close()
            End If

            strPCfgFilePath = Nothing

        Catch ex As Exception
            WriteLog(LogFilePath, Err.Number, ex.Message, "mMain-FennodexStartModule", "RegisterModule")
        Finally
            strPCfgFilePath = Nothing
            strNewENCModuleVal = Nothing
            ENCFileContent = Nothing
            strENCModuleValues = Nothing
            intStartIndex = Nothing
            intEndIndex = Nothing
            objFS = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Maps a product code (VPS) to a normalized name and evaluation-limit wording through its
    ''' ByRef outputs. TRDNAME gets the code that groups its variants, AddTrdMsg the limit sentence,
    ''' and TrdEnm a usage-progress sentence for two codes or an empty string. RM is the limit text;
    ''' when empty, each case fills in its own default before building the sentence. EvPeriod is
    ''' inserted as the trial length in days, and VN as the amount used so far where a progress
    ''' sentence is built.
    ''' </summary>
    Public Function GetEvaluationMessage(ByVal VPS As String, ByVal FX As String, ByVal VN As String, ByVal CV As String, ByVal RM As String, ByVal EvPeriod As Short, _
    ByRef TRDNAME As String, ByRef AddTrdMsg As String, ByRef TrdEnm As String) As String

        Dim strEvalVersionMsg As String = ""
        Select Case VPS
            ' Variant codes collapse to one TRDNAME, so callers can test a single name instead of
            ' every variant.
            Case "ARK", "ARKWE"
                TRDNAME = "ARKWE"
                'Evaluation version msg
                If RM = "" Then
                    ' RM is passed ByVal, so a default filled in here only shapes this message and
                    ' never reaches the caller.
                    RM = "10 records"
                End If

                AddTrdMsg = " This evaluation version exports and e-mails only the first " & RM & "."
                TrdEnm = ""
            Case "ARKAD"
                TRDNAME = "ARKAD"
                'Evaluation version msg
                If RM = "" Then
                    RM = "10 records"
                End If
                AddTrdMsg = " This evaluation version exports and e-mails only the first " & RM & "."
                TrdEnm = ""
            Case "ARKES"
                TRDNAME = "ARKES"
                'Evaluation version msg
                If RM = "" Then
                    RM = "100 records"
                End If
                AddTrdMsg = " This evaluation version exports and e-mails only the first " & RM & "."
                TrdEnm = ""
            Case "ARKIIS", "ARKIIS7"
                TRDNAME = "ARKIIS"
                ' This case puts the code itself in AddTrdMsg rather than a sentence.
                AddTrdMsg = "ARKIIS"
                TrdEnm = ""
            Case "ARKSP", "ARKSP2003", "ARKSP2007", "ARKSP2010"
                TRDNAME = "ARKSP"
                'Evaluation version msg
                If RM = "" Then
                    RM = "10 records"
                End If
                AddTrdMsg = " This evaluation version exports only the first " & RM & "."
                TrdEnm = ""
            Case "DocKIT", "DocKIT2003", "DocKIT2007", "DocKIT2010"
                TRDNAME = "DocKIT"
                'Evaluation version msg
                If RM = "" Then
                    RM = "1.5 GB data"
                End If
                ' With RM empty and EvPeriod 15 this reads ' You can migrate up to a maximum of
                ' 1.5 GB data during the 15-day trial period (whichever limit comes first).'.
                AddTrdMsg = " You can migrate up to a maximum of " & RM & " during the " & EvPeriod & "-day trial period (whichever limit comes first)."
                ' Progress sentence: VN '0.4 GB' with the defaults gives 'You have imported 0.4 GB
                ' of 1.5 GB data in the 15-day evaluation period.'.
                TrdEnm = "You have imported " & VN & " of " & RM & " in the " & EvPeriod & "-day evaluation period."
            Case "XPlica", "XPlica2003", "XPlica2007", "XPlica2010"
                TRDNAME = "XPlica"
                'Evaluation version msg
                If RM = "" Then
                    RM = "1.5 GB data"
                End If
                AddTrdMsg = " You can migrate up to a maximum of " & RM & " during the " & EvPeriod & "-day trial period (whichever limit comes first)."
                TrdEnm = ""
            Case "SPListX", "SPListX2010"
                TRDNAME = "SPListX"
                'Evaluation version msg
                If RM = "" Then
                    RM = "1.5 GB data"
                End If
                AddTrdMsg = " You can export up to a maximum of " & RM & " during the " & EvPeriod & "-day trial period (whichever limit comes first)."
                TrdEnm = ""
            Case "SPListM", "SPListM2010"
                TRDNAME = "SPListM"
                'Evaluation version msg
                If RM = "" Then
                    RM = "2000 items"
                End If
                AddTrdMsg = "You can import & manage metadata only " & RM & " in SharePoint lists during the " & EvPeriod & "-day evaluation period (whichever limit comes first)."
                TrdEnm = ""
            Case "FSMetaX"
                TRDNAME = "FSMetaX"
                'Evaluation version msg
                If RM = "" Then
                    RM = "2000 documents"
                End If
                AddTrdMsg = "You can extract metadata for only " & RM & " from file system during the " & EvPeriod & "-day evaluation period (whichever limit comes first)."
                ' Same progress pattern, counting extracted items against RM.
                TrdEnm = "You have extracted " & VN & " of " & RM & " in the " & EvPeriod & "-day evaluation period."
            Case "ADChangeTracker"
                TRDNAME = "ADChangeTracker"
                'Evaluation version msg
                If RM = "" Then
                    RM = "100 records"
                End If
                AddTrdMsg = " This evaluation version exports and e-mails only the first " & RM & " and retain only the last 15 sets of changes in its change history database."
                TrdEnm = ""
            Case "NTFSSecurityAuditor", "NTFS Security Auditor"
                TRDNAME = "NTFSSecurityAuditor"
                'Evaluation version msg
                If RM = "" Then
                    RM = "10 records"
                End If
                AddTrdMsg = " This evaluation version exports and e-mails only the first " & RM & "."
                TrdEnm = ""
            Case "ExchangeLogReporter"
                TRDNAME = "Exchange Message Log Reporter"
                'Evaluation version msg
                If RM = "" Then
                    RM = "100 records"
                End If
                AddTrdMsg = " This evaluation version exports and e-mails only the first " & RM & "."
                TrdEnm = ""
            Case "NTFSSecurityManager", "NTFS Security Manager"
                TRDNAME = "NTFSSecurityManager"
                'Evaluation version msg
                AddTrdMsg = " This evaluation version allows you to: (a) Grant, Revoke and Replace Permissions for up to a maximum of 5 shared folder(s)/file(s) (b) Copy Permissions for up to a maximum of 10 times during the Evaluation period (c) Modify Permissions for up to a maximum of 25 changes in the Access Control List of shared folder(s)/file(s) during every run of the product (d) Apply and Revoke CAP for up to a maximum of 5 shared folder(s)/file(s)."
                TrdEnm = ""
            Case "NTFSChangeAuditor", "NTFS Change Auditor"
                TRDNAME = "NTFSChangeAuditor"
                'Evaluation version msg
                If RM = "" Then
                    RM = "3 computers "
                End If

                AddTrdMsg = " This evaluation version allows you to audit changes for up to a maximum of " & RM & " only."
                TrdEnm = ""
            Case "Exchange Reports"
                TRDNAME = "Exchange Reports"
                'Evaluation version msg
                If RM = "" Then
                    RM = "100 records"
                End If
                AddTrdMsg = " This evaluation version exports and e-mails only the first " & RM & "."
                TrdEnm = ""
            Case "SharePoint Reports"
                TRDNAME = "SharePoint Reports"
                'Evaluation version msg
                If RM = "" Then
                    RM = "10 records"
                End If
                AddTrdMsg = " This evaluation version exports, publishes and e-mails only the first " & RM & "."
                TrdEnm = ""
            Case "Office 365 Export"
                TRDNAME = "Office 365 Export"
                'Evaluation version msg
                If RM = "" Then
                    RM = "100 mail items"
                End If
                ' The count is written into the text, so RM, even after its default is set, does
                ' not appear in the message.
                AddTrdMsg = " This evaluation version exports only first 100 mail items per folder."
                TrdEnm = ""
            Case "Office 365 Manager"
                TRDNAME = "Office 365 Manager"
                'Evaluation version msg
                AddTrdMsg = " This evaluation version allows you to manage (assign / remove licenses) only 50 accounts at a time."
                TrdEnm = ""
            Case "SPInsight"
                TRDNAME = "SPInsight"
                'Evaluation version msg
                If RM = "" Then
                    RM = "1000 records"
                End If
                AddTrdMsg = " This evaluation version exports only the first " & RM & "."
                TrdEnm = ""
            ' An unknown code passes through unchanged as TRDNAME with an empty AddTrdMsg, and
            ' TrdEnm keeps whatever the caller passed in.
            Case Else
                TRDNAME = VPS
                AddTrdMsg = ""

        End Select

        Return strEvalVersionMsg
    End Function

    ''' <summary>
    ''' Returns the requested name as an Object holding a String, so callers convert it with CStr;
    ''' any kind without a branch returns an empty string.
    ''' </summary>
    Public Function GetComputerName(ByVal number As ComputerNameKind) As Object
        Dim result As String = ""
        Select Case number
            Case ComputerNameKind.NetBiosName ' Machine Name
                result = Environment.MachineName
            Case ComputerNameKind.ShortDomainName
            Case ComputerNameKind.PhysicalHostName
            Case ComputerNameKind.FullyQualifiedName
                ' Appends the IP domain to the DNS host name unless the host name already contains
                ' it: host 'pc1' in domain 'lab.test' gives 'pc1.lab.test', while 'pc1.lab.test'
                ' is returned as is. With no domain, DomainName is empty, Contains('') is true,
                ' and the bare host name comes back.
                Dim DomainName As String = Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().DomainName
                Dim hostname As String = Net.Dns.GetHostName()
                If Not hostname.Contains(DomainName) Then
                    result = hostname & "." & DomainName ' Computer & Domain Name
                Else
                    result = hostname
                End If
            Case ComputerNameKind.DnsHostName
            Case ComputerNameKind.AlternateHostName
            Case ComputerNameKind.LocalMachineName
            Case ComputerNameKind.DomainHostName
            Case ComputerNameKind.ServerHostName
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Turns license-type text into the enum with exact, case-sensitive matches. 'Evaluation Copy'
    ''' depends on RegType: SingleUser maps to SingleUser, Evaluation to Evaluation, anything else
    ''' to Unlicensed; every caller in this module passes Evaluation. Text that matches no case,
    ''' including an empty string, returns the function's default value, Unlicensed (0).
    ''' </summary>
    Public Function ParseLicenseType(ByVal Linetype As String, ByVal RegType As LicenseType) As LicenseType
        Select Case Linetype
            Case "Multi License"
                ParseLicenseType = LicenseType.MultiUser
            Case "Single License"
                ParseLicenseType = LicenseType.SingleUser
            Case "NFR License"
                ParseLicenseType = LicenseType.Nfr
            Case "Evaluation Copy"
                If RegType = LicenseType.SingleUser Then
                    ParseLicenseType = LicenseType.SingleUser
                ElseIf RegType = LicenseType.Evaluation Then
                    ParseLicenseType = LicenseType.Evaluation
                Else
                    ParseLicenseType = LicenseType.Unlicensed
                End If
            Case "Consulting License"
                ParseLicenseType = LicenseType.Consulting
            Case "Free License"
                ParseLicenseType = LicenseType.Free
        End Select

    End Function

    ''' <summary>
    ''' Activates the product from key text CV. It reads the stored license fields from
    ''' ConfigFilePath and the key fields from CV plus KeySalt, then picks an outcome code: 2 when
    ''' the key has no license type or names another product, 3 on a major-version mismatch, 4 when
    ''' a machine-bound key fails the computer-name check, and 1 on a match. A match writes the key
    ''' as the new license file and sets Access to 1. A future valid-from date shows its own warning
    ''' and jumps to the end instead. The resulting LicenseType is stored in CurrentLicenseStatus
    ''' and returned.
    ''' </summary>
    Public Function ActivateProduct(ByVal VPS As String, ByVal VPSFX As String, ByVal CV As String, ByRef Access As Integer) As LicenseType
        Dim EvPeriod As Short
        Dim isMatch As Boolean
        Dim IsType As LicenseType
        Dim ActnType As Short
        Dim actnRslt As Short

        Dim strRegValue As String
        Dim strMachineName As String = ""
        Dim strPEFFullDate As String = ""
        Dim LKPID As String = ""
        Dim keyMajorVersion As String = ""
        Dim keyMinorVersion As String = ""
        Dim keyProductName As String = ""
        Dim computername As String = ""
        Dim fileActivationId As String = ""
        Dim strPEFEvalDate As String = ""
        Dim fileLicenseType As String = ""
        Dim fileMajorVersion As String = ""
        Dim fileMinorVersion As String = ""
        Dim fileProductName As String = ""
        Dim keyValidFrom As String = ""
        Dim strPEFCurntDate As String
        Dim strNetBiosName As String
        Dim validFromDate As Date

        ' The salt is appended before decryption, so KeySalt must be set before this call.
        strRegValue = CV & KeySalt

        ' Clears the VB error state so log entries recording Err.Number start from 0 for this
        ' activation.
        Err.Clear()
        ' A fresh manager for each call; ShowMismatchMessage and GetActivationId consult it
        ' afterwards.
        activeLicenseManager = New LicenseManager()

        'Get values from license file.
        ReadWriteProductLicense("USE_CONFIG_FILE", "GET", ConfigFilePath, VPS, VPSFX, nameText:=fileProductName, majorVersionText:=fileMajorVersion, _
            minorVersionText:=fileMinorVersion, licenseTypeText:=fileLicenseType, activationIdText:=fileActivationId)

        'Get values from password config file.
        ReadWriteProductLicense("USE_CONFIG_PASSWORD", "GET", strRegValue, VPS, VPSFX, nameText:=keyProductName, majorVersionText:=keyMajorVersion, _
            minorVersionText:=keyMinorVersion, licenseTypeText:=LKPID, evaluationPeriod:=EvPeriod, activationIdText:=strMachineName, validFromText:=keyValidFrom)

        ' The two reads above fill locals through named ByRef arguments. The file read gives the
        ' stored name, versions, type and activation id. The key read gives the key's name,
        ' versions, license type (LKPID), evaluation period, bound machine (through
        ' activationIdText) and valid-from date. When the license file is missing, its read exits
        ' before assigning anything, so every file value stays empty. Until a match succeeds, the
        ' returned type comes from the stored file.
        IsType = ParseLicenseType(fileLicenseType, LicenseType.Evaluation)
        ' LKPID is empty when the key has no LICENSETYPE field or its decryption throws, because
        ' the reader then assigns nothing; that is treated like a key for another product (code
        ' 2).
        If LKPID = "" Then
            ActnType = 2 'Registration
        Else
            If (LKPID = "Single License" Or LKPID = "NFR License" Or LKPID = "Consulting License" Or LKPID = "Free License") Then
                If fileActivationId <> "" Then
                    strPEFEvalDate = SafeSubstring(fileActivationId, 0, 1) & SafeSubstring(fileActivationId, 2, 1) & SafeSubstring(fileActivationId, 4, 1) & _
                            SafeSubstring(fileActivationId, 6, 1) & SafeSubstring(fileActivationId, 8, 1)
                End If

                If strMachineName <> "" Then
                    strPEFFullDate = SafeSubstring(strMachineName, 0, 1) & SafeSubstring(strMachineName, 2, 1) & SafeSubstring(strMachineName, 4, 1) & _
                            SafeSubstring(strMachineName, 6, 1) & SafeSubstring(strMachineName, 8, 1)
                End If

            End If

            ' Names and major versions are compared as exact, case-sensitive strings; minor
            ' versions are not compared at all.
            If keyProductName = fileProductName Then
                If keyMajorVersion = fileMajorVersion Then

                    'Check whether the machine is the same as the one the key was registered with,
                    'when a single licensed version is registered with a specific machine name.
                    isMatch = True
                    strPEFCurntDate = ""
                    ' Only these four types are bound to a machine; for any other type isMatch
                    ' stays True and the checks below are skipped.
                    If (LKPID = "Single License" Or LKPID = "NFR License" Or LKPID = "Consulting License" Or LKPID = "Free License") Then
                        isMatch = False
                        ' Machine binding passes when the key names no machine, or when its
                        ' machine equals the activation id stored in the license file; failing
                        ' that, it passes if it equals this computer's fully qualified or NetBIOS
                        ' name. All comparisons are trimmed and case-insensitive. For example, key
                        ' machine 'PC1' on a host whose NetBIOS name is 'pc1' matches on the last
                        ' check, after the fully qualified mismatch is logged.
                        If (strMachineName = "" Or strMachineName.ToLower.Trim = fileActivationId.ToLower.Trim) Then
                            isMatch = True
                        Else
                            strPEFCurntDate = CStr(GetComputerName(ComputerNameKind.FullyQualifiedName))
                            If (strMachineName.ToLower.Trim = strPEFCurntDate.ToLower.Trim) Then
                                isMatch = True
                            Else
                                WriteLog(LogFilePath, 0, "Mismatch of FullyQualifiedComputerName -" & strPEFCurntDate, "FennodexStartModule", "ActivateProduct_common")
                                strNetBiosName = CStr(GetComputerName(ComputerNameKind.NetBiosName))
                                If (strMachineName.ToLower.Trim = strNetBiosName.ToLower.Trim) Then
                                    isMatch = True
                                Else
                                    WriteLog(LogFilePath, 0, "Mismatch of NetBiosComputerName -" & strNetBiosName, "FennodexStartModule", "ActivateProduct_common")
                                    isMatch = False
                                End If
                            End If
                        End If

                    End If
                    ' A matched machine-bound key whose valid-from date is later than today is
                    ' refused. A warning is shown and control jumps to ExitLabel, skipping the
                    ' file write, the callback and ShowMismatchMessage, so the stored type is
                    ' returned.
                    If (isMatch And (LKPID = "Single License" Or LKPID = "NFR License" Or LKPID = "Consulting License" Or LKPID = "Free License")) Then
                        If Not String.IsNullOrEmpty(keyValidFrom) Then
                            ' GetCultureDateText rewrites the key's month/day/year text in the
                            ' current culture's long date pattern, and CDate then parses it under
                            ' that same culture.
                            validFromDate = CDate(GetCultureDateText(keyValidFrom))
                            If (Date.Now.Date < validFromDate.Date) Then
                                isMatch = False
                                MessageBox.Show("You can register this software on or after " & GetDisplayDate(keyValidFrom) & " only.", ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                GoTo ExitLabel
                            End If
                        Else
                            isMatch = True
                        End If
                    End If

                    ' Action 1 also tells WriteProductLicenseFile to rebuild the trial file.
                    actnRslt = 1
                    If isMatch = True Then
                        ' The license file is replaced before the returned type switches to the
                        ' key's type; if the write throws, nothing after it in this function runs.
                        WriteProductLicenseFile(actnRslt, CV, keyProductName, EvPeriod)
                        ActnType = 1
                        Access = 1 'Activated
                        IsType = ParseLicenseType(LKPID, LicenseType.Evaluation)
                    Else
                        ' Code 4 here means only the machine check failed; Access is left as the
                        ' caller passed it and the stored type is kept.
                        ActnType = 4
                        IsType = ParseLicenseType(fileLicenseType, LicenseType.Evaluation)
                    End If

                    ' Fires for both a successful match and a machine mismatch, passing the
                    ' returned type cast to ActivationResult.
                    If Not LicenseStatusChanged Is Nothing Then
                        LicenseStatusChanged.Invoke(CType(IsType, LicenseManager.ActivationResult), NotifyOnChange)
                    End If

                    isMatch = False
                Else
                    ' Code 3 is decided on major versions only; the minor values go to the message
                    ' for display.
                    ActnType = 3 'Version mismatch
                End If
            Else
                ' A key for a different product name gets code 2, the same as an unreadable key.
                ActnType = 2
            End If
        End If

        'Display Mismatch message if it's an activation.
        ShowMismatchMessage(ActnType, "", strMachineName, keyProductName, keyMajorVersion, keyMinorVersion, fileMajorVersion, fileMinorVersion)
' Reached either normally, after the outcome message, or by the valid-from jump; both paths record
' the returned type in CurrentLicenseStatus.
ExitLabel:
        CurrentLicenseStatus = CType(IsType, LicenseManager.ActivationResult)
        Return IsType
    End Function

    ''' <summary>
    ''' Same flow as ActivateProduct, applied to one module section. LN is the key text, AN the
    ''' module name whose '[MODULE AN START]...[MODULE AN END]' section is read from both the
    ''' license file and the key, and RM the poll value passed to the reader. On a match,
    ''' WriteModuleLicenseFile splices the key's section into the license and trial files instead of
    ''' replacing whole files. AN is the mismatch-message title and ModuleName the caption of the
    ''' valid-from warning.
    ''' </summary>
    Public Function ActivateModule(ByVal VPS As String, ByVal FX As String, ByVal LN As String, ByVal AN As String, ByVal RM As String, ByRef Access As Integer) As LicenseType
        Dim EvPeriod As Short
        Dim isMatch As Boolean
        Dim IsType As LicenseType
        Dim ActnType As Short
        Dim actnRslt As Short

        Dim strRegValue As String
        Dim strMachineName As String = ""
        Dim strPEFFullDate As String = ""
        Dim LKPID As String = ""
        Dim keyMajorVersion As String = ""
        Dim keyMinorVersion As String = ""
        Dim keyModuleName As String = ""
        Dim computername As String = ""
        Dim fileActivationId As String = ""
        Dim strPEFEvalDate As String = ""
        Dim fileLicenseType As String = ""
        Dim fileMajorVersion As String = ""
        Dim fileMinorVersion As String = ""
        Dim fileModuleName As String = ""
        Dim keyValidFrom As String = ""
        Dim strPEFCurntDate As String
        Dim strNetBiosName As String
        Dim validFromDate As Date

        strRegValue = LN & KeySalt
        Err.Clear()
        activeLicenseManager = New LicenseManager()

        'Get values from license file.
        ReadWriteModuleLicense("USE_CONFIG_FILE", "GET", ConfigFilePath, AN, RM, nameText:=fileModuleName, majorVersionText:=fileMajorVersion, _
            minorVersionText:=fileMinorVersion, licenseTypeText:=fileLicenseType, activationIdText:=fileActivationId)

        'Get values from password config file.
        ReadWriteModuleLicense("USE_CONFIG_PASSWORD", "GET", strRegValue, AN, RM, nameText:=keyModuleName, majorVersionText:=keyMajorVersion, _
            minorVersionText:=keyMinorVersion, licenseTypeText:=LKPID, evaluationPeriod:=EvPeriod, activationIdText:=strMachineName, validFromText:=keyValidFrom)

        ' A module section missing from the license file or the key leaves that side's values
        ' empty, so the name or version comparison below does not pass.
        IsType = ParseLicenseType(fileLicenseType, LicenseType.Evaluation)

        If LKPID = "" Then
            ActnType = 2
        Else
            If (LKPID = "Single License" Or LKPID = "NFR License" Or LKPID = "Consulting License" Or LKPID = "Free License") Then
                If fileActivationId <> "" Then
                    strPEFEvalDate = SafeSubstring(fileActivationId, 0, 1) & SafeSubstring(fileActivationId, 2, 1) & SafeSubstring(fileActivationId, 4, 1) & _
                            SafeSubstring(fileActivationId, 6, 1) & SafeSubstring(fileActivationId, 8, 1)
                End If

                If strMachineName <> "" Then
                    strPEFFullDate = SafeSubstring(strMachineName, 0, 1) & SafeSubstring(strMachineName, 2, 1) & SafeSubstring(strMachineName, 4, 1) & _
                            SafeSubstring(strMachineName, 6, 1) & SafeSubstring(strMachineName, 8, 1)
                End If

            End If

            If keyModuleName = fileModuleName Then
                If keyMajorVersion = fileMajorVersion Then
                    'Check whether the machine is the same as the one the key was registered with,
                    'when a single licensed version is registered with a specific machine name.
                    isMatch = True
                    strPEFCurntDate = ""
                    If (LKPID = "Single License" Or LKPID = "NFR License" Or LKPID = "Consulting License" Or LKPID = "Free License") Then
                        isMatch = False
                        ' Same machine-binding rule as the product path: no machine in the key, a
                        ' match with the stored activation id, or a trimmed, case-insensitive
                        ' match with the fully qualified or NetBIOS name.
                        If (strMachineName = "" Or strMachineName.ToLower.Trim = fileActivationId.ToLower.Trim) Then
                            isMatch = True
                        Else
                            strPEFCurntDate = CStr(GetComputerName(ComputerNameKind.FullyQualifiedName))
                            If (strMachineName.ToLower.Trim = strPEFCurntDate.ToLower.Trim) Then
                                isMatch = True
                            Else
                                WriteLog(LogFilePath, 0, "Mismatch of FullyQualifiedComputerName -" & strPEFCurntDate, "FennodexStartModule", "ActivateModules_common")
                                strNetBiosName = CStr(GetComputerName(ComputerNameKind.NetBiosName))
                                If (strMachineName.ToLower.Trim = strNetBiosName.ToLower.Trim) Then
                                    isMatch = True
                                Else
                                    isMatch = False
                                    WriteLog(LogFilePath, 0, "Mismatch of NetBiosComputerName -" & strNetBiosName, "FennodexStartModule", "ActivateModules_common")
                                End If
                            End If
                        End If

                    End If
                    ' A future valid-from date blocks the match and jumps to ExitLabel with the
                    ' module's stored type, as in the product path.
                    If (isMatch And (LKPID = "Single License" Or LKPID = "NFR License" Or LKPID = "Consulting License" Or LKPID = "Free License")) Then
                        If Not String.IsNullOrEmpty(keyValidFrom) Then
                            validFromDate = CDate(GetCultureDateText(keyValidFrom))
                            If (Date.Now.Date < validFromDate.Date) Then
                                isMatch = False
                                MessageBox.Show("You can register this module on or after " & GetDisplayDate(keyValidFrom) & " only.", ModuleName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                GoTo ExitLabel
                            End If
                        Else
                            isMatch = True
                        End If
                    End If

                    actnRslt = 1
                    If isMatch = True Then
                        ' Passes the whole key text; WriteModuleLicenseFile extracts only section
                        ' AN from it and leaves other modules' sections in the file untouched.
                        WriteModuleLicenseFile(actnRslt, LN, AN, EvPeriod)
                        ActnType = 1
                        Access = 1

                        IsType = ParseLicenseType(LKPID, LicenseType.Evaluation) 'Give the licence option for statistics
                    Else
                        ActnType = 4
                        IsType = ParseLicenseType(fileLicenseType, LicenseType.Evaluation)
                    End If
                    If Not LicenseStatusChanged Is Nothing Then
                        LicenseStatusChanged.Invoke(CType(IsType, LicenseManager.ActivationResult), NotifyOnChange)
                    End If

                    isMatch = False
                Else
                    ActnType = 3
                End If
            Else
                ' A key whose section names a different module gets code 2.
                ActnType = 2
            End If
        End If

        'Display Mismatch message if it's an activation.
        ShowMismatchMessage(ActnType, AN, strMachineName, keyModuleName, keyMajorVersion, keyMinorVersion, fileMajorVersion, fileMinorVersion)
' Both the normal path and the valid-from jump end here and record the returned type.
ExitLabel:
        CurrentLicenseStatus = CType(IsType, LicenseManager.ActivationResult)
        Return IsType
    End Function

    ''' <summary>
    ''' Reads only the activation id from the license file, using the module reader when the current
    ''' license manager is module based (itemName is then the section name) and the product reader
    ''' otherwise. Any exception, including the manager not yet existing, is logged and gives an
    ''' empty string; a missing license file also gives an empty string.
    ''' </summary>
    Public Function GetActivationId(ByVal itemName As String, ByVal prodId As String) As String

        Dim strModuleLicID As String = String.Empty

        Try
            If activeLicenseManager.IsModuleBased() = True Then
                ReadWriteModuleLicense("USE_CONFIG_FILE", "GET", ConfigFilePath, itemName, prodId, activationIdText:=strModuleLicID)
            Else
                ReadWriteProductLicense("USE_CONFIG_FILE", "GET", ConfigFilePath, itemName, prodId, activationIdText:=strModuleLicID)
            End If

            GetActivationId = strModuleLicID

        Catch ex As Exception
            WriteLog(LogFilePath, Err.Number, ex.Message, "mMain-FennodexStartModule", "GetIDFromCFG_common")
            GetActivationId = ""
        Finally
            strModuleLicID = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Mode 0 encrypts inputText and any other mode decrypts it, using a new TripleDesCipher built
    ''' on each call from the UTF-8 bytes of the GetCryptoKeys strings. Text written with mode 0 is
    ''' read back with mode 1 under the same key pair. Exceptions from the cipher are not caught
    ''' here; the callers' Try blocks log them.
    ''' </summary>
    Public Function TransformText(ByVal mode As Integer, ByVal inputText As String) As String
        ' Create a new instance of the CRYPTO class.
        Dim objCrypto As TripleDesCipher 'The Encryption and Decryption Class
        Dim strKey As String = ""
        Dim strIV As String = ""
        GetCryptoKeys(strKey, strIV)
        Dim objUTF8Key As New System.Text.UTF8Encoding
        Dim keyBytes() As Byte = objUTF8Key.GetBytes(strKey)
        Dim objIVUTF8 As New System.Text.UTF8Encoding
        Dim ivBytes() As Byte = objIVUTF8.GetBytes(strIV)
        objCrypto = New TripleDesCipher(keyBytes, ivBytes)
        Dim strResult As String
        If mode <> 0 Then
            strResult = objCrypto.DecryptText(inputText)
        Else
            strResult = objCrypto.EncryptText(inputText)
        End If
        objCrypto = Nothing
        Return strResult
    End Function

    ''' <summary>
    ''' Reads license fields from one of three sources chosen by storageType and, in PUT or UPDATE
    ''' mode, rewrites a file. 'USE_CONFIG_PASSWORD' decrypts storeValue itself as key text. The
    ''' other types treat storeValue as a file path and decrypt the file's contents. GET splits the
    ''' text on FieldSeparator into KEY=value fields and copies the values to the ByRef outputs;
    ''' callers name only the outputs they need. Errors are logged and not rethrown.
    ''' </summary>
    Public Function ReadWriteProductLicense(ByVal storageType As String, ByVal getOrPut As String, ByVal storeValue As String, ByVal itemName As String, ByVal pollValue As String, _
    Optional ByRef originalText As String = "", _
    Optional ByRef firstTimeText As String = "", _
    Optional ByRef nameText As String = "", _
    Optional ByRef reservedText1 As String = "", _
    Optional ByRef majorVersionText As String = "", _
    Optional ByRef minorVersionText As String = "", _
    Optional ByRef licenseTypeText As String = "", _
    Optional ByRef licenseDispNameText As String = "", _
    Optional ByRef licenseDescText As String = "", _
    Optional ByRef evaluationPeriod As Short = 0, _
    Optional ByRef reservedText2 As String = "", _
    Optional ByRef customerNameText As String = "", _
    Optional ByRef customerEmailText As String = "", _
    Optional ByRef numLicenseText As String = "", _
    Optional ByRef purchasedOnText As String = "", _
    Optional ByRef validUntilText As String = "", _
    Optional ByRef activationIdText As String = "", _
    Optional ByRef validFromText As String = "", _
    Optional ByRef validUntilDispText As String = "", _
    Optional ByRef validFromDispText As String = "", _
    Optional ByRef unitDisplayNames As List(Of String) = Nothing, _
    Optional ByRef numUnits As List(Of String) = Nothing, _
    Optional ByRef licenseEditionText As String = "") As Short

        Dim intConfigType As Short
        Dim evalPeriodValue As Short
        Dim intSubString As Short
        Dim numUnitList As List(Of String)
        Dim unitDisplayList As List(Of String)
        Dim newContent As String
        Dim passwordContent As String
        Dim actStream As FileStream

        Dim originalValue As String = String.Empty
        Dim firstTimeValue As String = String.Empty
        Dim productNameValue As String = String.Empty
        Dim reservedValue1 As String = String.Empty
        Dim majorVersionValue As String = String.Empty
        Dim minorVersionValue As String = String.Empty
        Dim licenseTypeValue As String = String.Empty
        Dim licenseDispNameValue As String = String.Empty
        Dim licenseDescValue As String = String.Empty
        Dim reservedValue2 As String = String.Empty
        Dim customerNameValue As String = String.Empty
        Dim customerEmailValue As String = String.Empty
        Dim numLicenseValue As String = String.Empty
        Dim purchasedOnValue As String = String.Empty
        Dim validUntilValue As String = String.Empty
        Dim activationIdValue As String = String.Empty
        Dim validFromValue As String = String.Empty
        Dim validUntilDispValue As String = String.Empty
        Dim validFromDispValue As String = String.Empty
        Dim strLicType As String = String.Empty
        Dim strRegCustName As String = String.Empty
        Dim licenseEditionValue As String = String.Empty
        Dim strLicDispName As String = String.Empty
        Dim strTrialPeriod As String = String.Empty
        Dim strModuleContent As String = String.Empty
        Dim strGName As String = String.Empty
        Dim newModuleContent As String = String.Empty
        newContent = String.Empty
        passwordContent = String.Empty
        Dim fileContent As String = String.Empty
        unitDisplayList = New List(Of String)
        numUnitList = New List(Of String)
        Dim arrLicInfoDetails As Object
        Dim sVals() As String

        Try
            ' Key fields are found with Contains and cut with Substring after the prefix length,
            ' so each prefix must start its field. Each test is a separate If, so a later matching
            ' field overwrites an earlier one, and key values are not trimmed. For example,
            ' 'ACTIVATIONID=PC1' gives 'PC1'.
            If storageType = "USE_CONFIG_PASSWORD" Then
                passwordContent = TransformText(1, storeValue)
                sVals = passwordContent.Split(CChar(FieldSeparator))

                ' The loop counter is a Short, so text with more than 32767 fields would overflow
                ' CShort and end in the Catch.
                For intSubString = CShort(sVals.GetLowerBound(0)) To CShort(sVals.GetUpperBound(0))

                    strGName = String.Empty
                    strGName = sVals(intSubString)
                    If Not String.IsNullOrEmpty(strGName) Then

                        ' Subscription and maintenance date fields are skipped first because names
                        ' like 'SUBSCRIPTIONVALIDFROM=' contain 'VALIDFROM=' and would otherwise
                        ' overwrite the plain valid-from value.
                        If (strGName.Contains("SUBSCRIPTIONVALIDFROM=") Or strGName.Contains("SUBSCRIPTIONVALIDUNTIL=") Or strGName.Contains("MAINTENANCEVALIDFROM=") Or strGName.Contains("MAINTENANCEVALIDUNTIL=") Or strGName.Contains("MAINTENANCEENDDATE=") Or strGName.Contains("MAINTENANCESTARTDATE=")) Then
                            GoTo FENNODEX_Nxt
                        End If

                        If strGName.Contains("PRODUCTNAME=") Then
                            productNameValue = strGName.Substring("PRODUCTNAME=".Length)
                        End If
                        If strGName.Contains("PRODUCTMAJORVERSION=") Then
                            majorVersionValue = strGName.Substring("PRODUCTMAJORVERSION=".Length)
                        End If
                        If strGName.Contains("PRODUCTMINORVERSION=") Then
                            minorVersionValue = strGName.Substring("PRODUCTMINORVERSION=".Length)
                        End If
                        If strGName.Contains("LICENSETYPE=") Then
                            licenseTypeValue = strGName.Substring("LICENSETYPE=".Length)
                        End If
                        If strGName.Contains("EVALUATIONPERIOD=") Then
                            ' CShort throws on a non-numeric period; the Catch logs it, and since
                            ' the copy to the outputs is then skipped, every output keeps the
                            ' value the caller passed.
                            evalPeriodValue = CShort(strGName.Substring("EVALUATIONPERIOD=".Length))
                        End If
                        If strGName.Contains("ACTIVATIONID=") Then
                            activationIdValue = strGName.Substring("ACTIVATIONID=".Length)
                        End If
                        If strGName.Contains("VALIDFROM=") Then
                            validFromValue = strGName.Substring("VALIDFROM=".Length)
                        End If

                    End If
FENNODEX_Nxt:
                Next

            Else
                ' 'USE_LICENSE_FILE' opens the path with OpenWrite when it does not exist and
                ' reads it otherwise. Any other file type leaves the function before any output is
                ' assigned when the file is missing.
                If storageType = "USE_LICENSE_FILE" Then
                    If Not System.IO.File.Exists(storeValue) Then
                        actStream = System.IO.File.OpenWrite(storeValue)
                    Else
                        actStream = File.OpenRead(storeValue)
                    End If
                Else
                    If Not System.IO.File.Exists(storeValue) Then
                        Exit Function
                    End If
                    actStream = File.OpenRead(storeValue)
                End If
                Dim actReader As StreamReader
                actReader = New StreamReader(actStream)
                Dim content As String
                content = actReader.ReadToEnd()
                fileContent = content
                actReader.Close()
                actStream.Close()
                ' The whole file is decrypted before parsing and before any PUT or UPDATE, so
                ' writes start from the decrypted text.
                newContent = TransformText(1, fileContent)

                If getOrPut = "GET" Then

                    ' In the file branch the tests form one ElseIf chain, so each field is matched
                    ' against at most one name. The subscription and maintenance names are caught
                    ' first so that their contained 'VALIDFROM=' or 'VALIDUNTIL=' cannot reach the
                    ' plain branches.
                    sVals = newContent.Split(CChar(FieldSeparator))

                    For intSubString = CShort(sVals.GetLowerBound(0)) To CShort(sVals.GetUpperBound(0))
                        strGName = sVals(intSubString)
                        If (strGName.Contains("SUBSCRIPTIONVALIDFROM=") Or strGName.Contains("SUBSCRIPTIONVALIDUNTIL=") Or strGName.Contains("MAINTENANCEVALIDFROM=") Or strGName.Contains("MAINTENANCEVALIDUNTIL=") Or strGName.Contains("MAINTENANCEENDDATE=") Or strGName.Contains("MAINTENANCESTARTDATE=")) Then
                            'Subscription and maintenance entries are not read here.
                        ElseIf strGName.Contains("ORIGINAL=") Then
                            strGName = strGName.Substring(10, strGName.Length - 10)
                            ' Reads as (value = '') = False, so only non-empty values are taken.
                            ' Original, first-time and product name also keep the first
                            ' occurrence; most other fields take the last.
                            If strGName = "" = False And originalValue = "" Then
                                originalValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("FIRSTTIME=") Then
                            strGName = strGName.Substring(10, strGName.Length - 10)
                            If strGName = "" = False And firstTimeValue = "" Then
                                firstTimeValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("PRODUCTNAME=") Then
                            ' Each branch drops a fixed count equal to its prefix length, here 12
                            ' for 'PRODUCTNAME=', and then trims; 'PRODUCTNAME= Tool ' yields
                            ' 'Tool'.
                            strGName = strGName.Substring(12, strGName.Length - 12)
                            If strGName = "" = False And productNameValue = "" Then
                                productNameValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("PRODUCTMAJORVERSION=") Then
                            strGName = strGName.Substring(20, strGName.Length - 20)
                            If strGName = "" = False Then
                                majorVersionValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("PRODUCTMINORVERSION=") Then
                            strGName = strGName.Substring(20, strGName.Length - 20)
                            If strGName = "" = False Then
                                minorVersionValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("LICENSETYPE=") Then
                            strGName = strGName.Substring(12, strGName.Length - 12)
                            If strGName = "" = False Then
                                licenseTypeValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("LICENSEDISPNAME=") Then
                            strGName = strGName.Substring(16, strGName.Length - 16)
                            If strGName = "" = False Then
                                licenseDispNameValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("LICENSEDESC=") Then
                            strGName = strGName.Substring(12, strGName.Length - 12)
                            If strGName = "" = False Then
                                licenseDescValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("EVALUATIONPERIOD=") Then
                            strGName = strGName.Substring(17, strGName.Length - 17)
                            If strGName = "" = False Then
                                ' A non-numeric period throws here and, through the Catch, leaves
                                ' every output untouched.
                                evalPeriodValue = CShort(strGName.Trim)
                            End If
                        ElseIf strGName.Contains("CUSTOMERNAME=") Then
                            strGName = strGName.Substring(13, strGName.Length - 13)
                            If strGName = "" = False Then
                                customerNameValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("CUSTOMEREMAIL=") Then
                            strGName = strGName.Substring(14, strGName.Length - 14)
                            If strGName = "" = False Then
                                customerEmailValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("NUMLICENSE=") Then
                            strGName = strGName.Substring(11, strGName.Length - 11)
                            If strGName = "" = False Then
                                numLicenseValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("PURCHASEDON=") Then
                            strGName = strGName.Substring(12, strGName.Length - 12)
                            If strGName = "" = False Then
                                purchasedOnValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("VALIDUNTIL=") Then
                            strGName = strGName.Substring(11, strGName.Length - 11)
                            If strGName = "" = False Then
                                validUntilValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("ACTIVATIONID=") Then
                            strGName = strGName.Substring(13, strGName.Length - 13)
                            If strGName = "" = False Then
                                activationIdValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("VALIDFROM=") Then
                            strGName = strGName.Substring(10, strGName.Length - 10)
                            If strGName = "" = False Then
                                validFromValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("VALIDUNTILDISPLAYNAME=") Then
                            strGName = strGName.Substring(22, strGName.Length - 22)
                            If strGName = "" = False Then
                                validUntilDispValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("VALIDFROMDISPLAYNAME=") Then
                            strGName = strGName.Substring(21, strGName.Length - 21)
                            If strGName = "" = False Then
                                validFromDispValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("UNITDISPLAYNAME=") Then
                            strGName = strGName.Substring(16, strGName.Length - 16)
                            If strGName = "" = False Then
                                ' Unit display names and unit counts are appended in file order,
                                ' so the two lists pair up by index only when the file lists them
                                ' in matching order.
                                unitDisplayList.Add(strGName.Trim)
                            End If
                        ElseIf strGName.Contains("NUMUNITS=") Then
                            strGName = strGName.Substring(9, strGName.Length - 9)
                            If strGName = "" = False Then
                                numUnitList.Add(strGName.Trim)
                            End If
                        ElseIf strGName.Contains("LICENSEEDITION=") Then
                            strGName = strGName.Substring(15, strGName.Length - 15)
                            If strGName = "" = False Then
                                licenseEditionValue = strGName.Trim
                            End If

                        End If
                        strGName = String.Empty
                    Next

                End If
            End If

            ' Outputs are assigned only here, after a full parse; an exception earlier leaves
            ' every ByRef argument as the caller passed it.
            If getOrPut = "GET" Then
                originalText = originalValue
                firstTimeText = firstTimeValue
                nameText = productNameValue
                reservedText1 = reservedValue1
                majorVersionText = majorVersionValue
                minorVersionText = minorVersionValue
                licenseTypeText = licenseTypeValue
                licenseDispNameText = licenseDispNameValue
                licenseDescText = licenseDescValue
                evaluationPeriod = evalPeriodValue
                reservedText2 = reservedValue2
                customerNameText = customerNameValue
                customerEmailText = customerEmailValue
                numLicenseText = numLicenseValue
                purchasedOnText = purchasedOnValue
                validUntilText = validUntilValue
                activationIdText = activationIdValue
                validFromText = validFromValue
                validUntilDispText = validUntilDispValue
                validFromDispText = validFromDispValue
                unitDisplayNames = unitDisplayList
                numUnits = numUnitList
                licenseEditionText = licenseEditionValue
            ElseIf getOrPut = "PUT" Or getOrPut = "UPDATE" Then
                ' PUT appends a separator, itemName and an ACTIVATIONID field to the decrypted
                ' text; for example 'A=1' with itemName 'B' and id 'X' becomes
                ' 'A=1|B|ACTIVATIONID=X'. UPDATE replaces every occurrence of originalText with
                ' firstTimeText. 'USE_LICENSE_FILE' appends originalText. The result is
                ' re-encrypted and written over storeValue.
                If storageType = "USE_CONFIG_FILE" Then
                    If getOrPut = "PUT" Then
                        newContent = newContent + FieldSeparator + itemName
                        newContent = newContent + FieldSeparator + "ACTIVATIONID=" + activationIdText
                    ElseIf getOrPut = "UPDATE" Then
                        newContent = newContent.Replace(originalText, firstTimeText)
                    End If
                ElseIf storageType = "USE_LICENSE_FILE" Then
                    newContent = newContent + FieldSeparator + originalText
                End If
                Dim objWriter0 As New System.IO.StreamWriter(storeValue)
                objWriter0.Write(TransformText(0, newContent))
                objWriter0.Close()
            End If
        Catch ex As Exception
            ' The mode is part of the logged source, so GET and PUT failures can be told apart in
            ' the log.
            WriteLog(LogFilePath, Err.Number, ex.Message, "mMain-FennodexStartModule", "GetORPutLicenseInfo -" & getOrPut)
        Finally
            originalValue = Nothing
            firstTimeValue = Nothing
            productNameValue = Nothing
            reservedValue1 = Nothing
            majorVersionValue = Nothing
            minorVersionValue = Nothing
            licenseTypeValue = Nothing
            licenseDispNameValue = Nothing
            licenseDescValue = Nothing
            evalPeriodValue = Nothing
            reservedValue2 = Nothing
            customerNameValue = Nothing
            customerEmailValue = Nothing
            numLicenseValue = Nothing
            purchasedOnValue = Nothing
            validUntilValue = Nothing
            activationIdValue = Nothing
            validFromValue = Nothing
            validUntilDispValue = Nothing
            validFromDispValue = Nothing
            strLicType = Nothing
            strRegCustName = Nothing
            licenseEditionValue = Nothing
            intConfigType = Nothing
            strLicDispName = Nothing
            strTrialPeriod = Nothing
            strModuleContent = Nothing
            strGName = Nothing
            newModuleContent = Nothing
            newContent = Nothing
            sVals = Nothing
            passwordContent = Nothing
            arrLicInfoDetails = Nothing
            intSubString = Nothing
            fileContent = Nothing
            actStream = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Module counterpart of ReadWriteProductLicense. Every source is first narrowed to the text
    ''' between '[MODULE itemName START]' and '[MODULE itemName END]', and fields are read from that
    ''' section only. PUT and UPDATE rewrite just that section inside the full decrypted file before
    ''' re-encrypting it. Field names use MODULE prefixes where the product reader uses PRODUCT
    ''' ones.
    ''' </summary>
    Public Function ReadWriteModuleLicense(ByVal storageType As String, ByVal getOrPut As String, ByVal storeValue As String, ByVal itemName As String, ByVal pollValue As String, _
    Optional ByRef originalText As String = "", _
    Optional ByRef firstTimeText As String = "", _
    Optional ByRef nameText As String = "", _
    Optional ByRef reservedText1 As String = "", _
    Optional ByRef majorVersionText As String = "", _
    Optional ByRef minorVersionText As String = "", _
    Optional ByRef licenseTypeText As String = "", _
    Optional ByRef licenseDispNameText As String = "", _
    Optional ByRef licenseDescText As String = "", _
    Optional ByRef evaluationPeriod As Short = 0, _
    Optional ByRef reservedText2 As String = "", _
    Optional ByRef customerNameText As String = "", _
    Optional ByRef customerEmailText As String = "", _
    Optional ByRef numLicenseText As String = "", _
    Optional ByRef purchasedOnText As String = "", _
    Optional ByRef validUntilText As String = "", _
    Optional ByRef activationIdText As String = "", _
    Optional ByRef validFromText As String = "", _
    Optional ByRef validUntilDispText As String = "", _
    Optional ByRef validFromDispText As String = "", _
    Optional ByRef unitDisplayNames As List(Of String) = Nothing, _
    Optional ByRef numUnits As List(Of String) = Nothing, _
    Optional ByRef licenseEditionText As String = "") As Short

        Dim intStartIndex As Integer
        Dim intSubString As Short
        Dim evalPeriodValue As Short
        Dim intEndIndex As Integer
        Dim intConfigType As Integer
        Dim numUnitList As List(Of String)
        Dim unitDisplayList As List(Of String)
        Dim moduleContent As String
        Dim passwordContent As String
        Dim actStream As FileStream

        Dim originalValue As String = String.Empty
        Dim firstTimeValue As String = String.Empty
        Dim moduleNameValue As String = String.Empty
        Dim reservedValue1 As String = String.Empty
        Dim majorVersionValue As String = String.Empty
        Dim minorVersionValue As String = String.Empty
        Dim licenseTypeValue As String = String.Empty
        Dim licenseDispNameValue As String = String.Empty
        Dim licenseDescValue As String = String.Empty
        Dim reservedValue2 As String = String.Empty
        Dim customerNameValue As String = String.Empty
        Dim customerEmailValue As String = String.Empty
        Dim numLicenseValue As String = String.Empty
        Dim purchasedOnValue As String = String.Empty
        Dim validUntilValue As String = String.Empty
        Dim activationIdValue As String = String.Empty
        Dim validFromValue As String = String.Empty
        Dim validUntilDispValue As String = String.Empty
        Dim validFromDispValue As String = String.Empty
        Dim strLicType As String = String.Empty
        Dim strRegCustName As String = String.Empty
        Dim licenseEditionValue As String = String.Empty
        Dim strLicDispName As String = String.Empty
        Dim strTrialPeriod As String = String.Empty
        Dim newModuleContent As String = String.Empty
        Dim strGName As String = String.Empty
        Dim strSeat As String = String.Empty
        moduleContent = String.Empty
        passwordContent = String.Empty
        Dim fileContent As String = String.Empty
        Dim fullContent As String = String.Empty
        Dim originalSection As String = String.Empty
        unitDisplayList = New List(Of String)
        numUnitList = New List(Of String)
        Dim arrLicInfoDetails As Object
        Dim sVals0() As String

        Try
            If storageType = "USE_CONFIG_PASSWORD" Then
                passwordContent = TransformText(1, storeValue)
                ' The start is the marker index plus the marker length without its inner space
                ' plus 1, which equals the full marker length. For name 'A', 15 + 1 = 16 lands on
                ' the separator right after '[MODULE A START]'; the Trim below removes it along
                ' with the one before END.
                intStartIndex = (passwordContent.IndexOf("[MODULE " + itemName + " START]")) + _
                                ("[MODULE " + itemName + "START]").Length + 1 'Length of constant 1
                intEndIndex = passwordContent.LastIndexOf("[MODULE " + itemName + " END]")
                passwordContent = passwordContent.Substring(intStartIndex, intEndIndex - intStartIndex)
                passwordContent = passwordContent.Trim("|"c)
                ' The section body is then parsed like a product key: separate If tests, untrimmed
                ' values, prefixes required at the start of each field.
                sVals0 = passwordContent.Split(CChar(FieldSeparator))

                For intSubString = CShort(sVals0.GetLowerBound(0)) To CShort(sVals0.GetUpperBound(0))

                    strGName = String.Empty
                    strGName = sVals0(intSubString)

                    If Not String.IsNullOrEmpty(strGName) Then
                        If (strGName.Contains("SUBSCRIPTIONVALIDFROM=") Or strGName.Contains("SUBSCRIPTIONVALIDUNTIL=") Or strGName.Contains("MAINTENANCEVALIDFROM=") Or strGName.Contains("MAINTENANCEVALIDUNTIL=") Or strGName.Contains("MAINTENANCEENDDATE=") Or strGName.Contains("MAINTENANCESTARTDATE=")) Then
                            GoTo FENNODEX_ModNxt
                        End If

                        ' A later field containing one of these names overwrites an earlier match,
                        ' as in the product key branch.
                        If strGName.Contains("MODULENAME=") Then
                            moduleNameValue = strGName.Substring("MODULENAME=".Length)
                        End If
                        If strGName.Contains("MODULEMAJORVERSION=") Then
                            majorVersionValue = strGName.Substring("MODULEMAJORVERSION=".Length)
                        End If
                        If strGName.Contains("MODULEMINORVERSION=") Then
                            minorVersionValue = strGName.Substring("MODULEMINORVERSION=".Length)
                        End If
                        If strGName.Contains("LICENSETYPE=") Then
                            licenseTypeValue = strGName.Substring("LICENSETYPE=".Length)
                        End If

                        If strGName.Contains("EVALUATIONPERIOD=") Then
                            evalPeriodValue = CShort(strGName.Substring("EVALUATIONPERIOD=".Length))
                        End If

                        If strGName.Contains("ACTIVATIONID=") Then
                            activationIdValue = strGName.Substring("ACTIVATIONID=".Length)
                        End If
                        If strGName.Contains("VALIDFROM=") Then
                            validFromValue = strGName.Substring("VALIDFROM=".Length)
                        End If

                    End If
FENNODEX_ModNxt:
                Next

            Else
                ' Same file opening as the product reader: a missing file is opened with OpenWrite
                ' for 'USE_LICENSE_FILE', and any other type returns before any output is
                ' assigned.
                If storageType = "USE_LICENSE_FILE" Then
                    If Not System.IO.File.Exists(storeValue) Then
                        actStream = System.IO.File.OpenWrite(storeValue)
                    Else
                        actStream = System.IO.File.OpenRead(storeValue)
                    End If
                Else
                    If Not System.IO.File.Exists(storeValue) Then
                        Exit Function
                    End If
                    actStream = File.OpenRead(storeValue)
                End If
                Dim actReader As StreamReader
                actReader = New StreamReader(actStream)
                Dim ENCFileContent As String
                ENCFileContent = actReader.ReadToEnd()
                fileContent = ENCFileContent
                actReader.Close()
                actStream.Close()
                moduleContent = TransformText(1, fileContent)
                ' fullContent keeps the whole decrypted file so that PUT or UPDATE can put the
                ' edited section back in place.
                fullContent = moduleContent
                intStartIndex = (moduleContent.IndexOf("[MODULE " + itemName + " START]")) + _
                                ("[MODULE " + itemName + "START]").Length + 1

                intEndIndex = moduleContent.LastIndexOf("[MODULE " + itemName + " END]")

                moduleContent = moduleContent.Substring(intStartIndex, intEndIndex - intStartIndex)
                ' originalSection is the untouched trimmed body, used to find the section when
                ' writing back; moduleContent is the copy that PUT and UPDATE edit.
                originalSection = moduleContent.Trim("|"c)
                moduleContent = moduleContent.Trim("|"c)
                If getOrPut = "GET" Then

                    sVals0 = moduleContent.Split(CChar(FieldSeparator))

                    For intSubString = CShort(sVals0.GetLowerBound(0)) To CShort(sVals0.GetUpperBound(0))
                        strGName = sVals0(intSubString)
                        If (strGName.Contains("SUBSCRIPTIONVALIDFROM=") Or strGName.Contains("SUBSCRIPTIONVALIDUNTIL=") Or strGName.Contains("MAINTENANCEVALIDFROM=") Or strGName.Contains("MAINTENANCEVALIDUNTIL=") Or strGName.Contains("MAINTENANCEENDDATE=") Or strGName.Contains("MAINTENANCESTARTDATE=")) Then
                            'Subscription and maintenance entries are not read here.
                        ElseIf strGName.Contains("ORIGINAL=") Then
                            strGName = strGName.Substring(10, strGName.Length - 10)
                            If strGName = "" = False And originalValue = "" Then
                                originalValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("FIRSTTIME=") Then
                            strGName = strGName.Substring(10, strGName.Length - 10)
                            If strGName = "" = False And firstTimeValue = "" Then
                                firstTimeValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("MODULENAME=") Then
                            strGName = strGName.Substring(11, strGName.Length - 11)
                            ' As in the product reader, the module name keeps its first non-empty
                            ' occurrence.
                            If strGName = "" = False And moduleNameValue = "" Then
                                moduleNameValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("MODULEMAJORVERSION=") Then
                            strGName = strGName.Substring(19, strGName.Length - 19)
                            If strGName = "" = False Then
                                majorVersionValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("MODULEMINORVERSION=") Then
                            strGName = strGName.Substring(19, strGName.Length - 19)
                            If strGName = "" = False Then
                                minorVersionValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("LICENSETYPE=") Then
                            strGName = strGName.Substring(12, strGName.Length - 12)
                            If strGName = "" = False Then
                                licenseTypeValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("LICENSEDISPNAME=") Then
                            strGName = strGName.Substring(16, strGName.Length - 16)
                            If strGName = "" = False Then
                                licenseDispNameValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("LICENSEDESC=") Then
                            strGName = strGName.Substring(12, strGName.Length - 12)
                            If strGName = "" = False Then
                                licenseDescValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("EVALUATIONPERIOD=") Then
                            strGName = strGName.Substring(17, strGName.Length - 17)
                            If strGName = "" = False Then
                                evalPeriodValue = CShort(strGName.Trim)
                            End If
                        ElseIf strGName.Contains("CUSTOMERNAME=") Then
                            strGName = strGName.Substring(13, strGName.Length - 13)
                            If strGName = "" = False Then
                                customerNameValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("CUSTOMEREMAIL=") Then
                            strGName = strGName.Substring(14, strGName.Length - 14)
                            If strGName = "" = False Then
                                customerEmailValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("NUMLICENSE=") Then
                            strGName = strGName.Substring(11, strGName.Length - 11)
                            If strGName = "" = False Then
                                numLicenseValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("PURCHASEDON=") Then
                            strGName = strGName.Substring(12, strGName.Length - 12)
                            If strGName = "" = False Then
                                purchasedOnValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("VALIDUNTIL=") Then
                            strGName = strGName.Substring(11, strGName.Length - 11)
                            If strGName = "" = False Then
                                validUntilValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("ACTIVATIONID=") Then
                            strGName = strGName.Substring(13, strGName.Length - 13)
                            If strGName = "" = False Then
                                activationIdValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("VALIDFROM=") Then
                            strGName = strGName.Substring(10, strGName.Length - 10)
                            If strGName = "" = False Then
                                validFromValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("VALIDUNTILDISPLAYNAME=") Then
                            strGName = strGName.Substring(22, strGName.Length - 22)
                            If strGName = "" = False Then
                                validUntilDispValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("VALIDFROMDISPLAYNAME=") Then
                            strGName = strGName.Substring(21, strGName.Length - 21)
                            If strGName = "" = False Then
                                validFromDispValue = strGName.Trim
                            End If
                        ElseIf strGName.Contains("UNITDISPLAYNAME=") Then
                            strGName = strGName.Substring(16, strGName.Length - 16)
                            If strGName = "" = False Then
                                unitDisplayList.Add(strGName.Trim)
                            End If
                        ElseIf strGName.Contains("NUMUNITS=") Then
                            strGName = strGName.Substring(9, strGName.Length - 9)
                            If strGName = "" = False Then
                                numUnitList.Add(strGName.Trim)
                            End If
                        ElseIf strGName.Contains("LICENSEEDITION=") Then
                            strGName = strGName.Substring(15, strGName.Length - 15)
                            If strGName = "" = False Then
                                licenseEditionValue = strGName.Trim
                            End If
                        End If
                        strGName = String.Empty
                    Next
                End If
            End If

            If getOrPut = "GET" Then
                originalText = originalValue
                firstTimeText = firstTimeValue
                nameText = moduleNameValue
                reservedText1 = reservedValue1
                majorVersionText = majorVersionValue
                minorVersionText = minorVersionValue
                licenseTypeText = licenseTypeValue
                licenseDispNameText = licenseDispNameValue
                licenseDescText = licenseDescValue
                evaluationPeriod = evalPeriodValue
                reservedText2 = reservedValue2
                customerNameText = customerNameValue
                customerEmailText = customerEmailValue
                numLicenseText = numLicenseValue
                purchasedOnText = purchasedOnValue
                validUntilText = validUntilValue
                activationIdText = activationIdValue
                validFromText = validFromValue
                validUntilDispText = validUntilDispValue
                validFromDispText = validFromDispValue
                unitDisplayNames = unitDisplayList
                numUnits = numUnitList
                licenseEditionText = licenseEditionValue
            ElseIf getOrPut = "PUT" Or getOrPut = "UPDATE" Then
                If storageType = "USE_CONFIG_FILE" Then
                    ' PUT appends inside the section; body 'A=1' with itemName 'B' and id 'X'
                    ' becomes 'A=1|B|ACTIVATIONID=X'.
                    If getOrPut = "PUT" Then
                        moduleContent = moduleContent + FieldSeparator + itemName
                        moduleContent = moduleContent + FieldSeparator + "ACTIVATIONID=" + activationIdText
                    ElseIf getOrPut = "UPDATE" Then
                        moduleContent = moduleContent.Replace(originalText, firstTimeText)
                    End If
                ElseIf storageType = "USE_LICENSE_FILE" Then
                    moduleContent = moduleContent + FieldSeparator + originalText
                End If

                ' Separators are trimmed before rebuilding, so the section is written back with
                ' exactly one separator after START and one before END.
                moduleContent = moduleContent.Trim("|"c)

                'Write to file
                moduleContent = fullContent.Replace("[MODULE " + itemName + " START]" + FieldSeparator + _
                 originalSection + FieldSeparator + "[MODULE " + itemName + " END]", _
                 "[MODULE " + itemName + " START]" + FieldSeparator + _
                 moduleContent + FieldSeparator + "[MODULE " + itemName + " END]")

                ' The Replace above finds the section only when the stored file had exactly one
                ' separator on each side of the body; otherwise the whole file is re-encrypted
                ' with its content unchanged.
                Dim objWriter0 As New System.IO.StreamWriter(storeValue)
                objWriter0.Write(TransformText(0, moduleContent))
                objWriter0.Close()
            End If

        Catch ex As Exception
            WriteLog(LogFilePath, Err.Number, ex.Message, "mMain-FennodexStartModule", "GetORPutModuleLicenseInfo -" & getOrPut)
        Finally
            originalValue = Nothing
            firstTimeValue = Nothing
            moduleNameValue = Nothing
            reservedValue1 = Nothing
            majorVersionValue = Nothing
            minorVersionValue = Nothing
            licenseTypeValue = Nothing
            licenseDispNameValue = Nothing
            licenseDescValue = Nothing
            evalPeriodValue = Nothing
            reservedValue2 = Nothing
            customerNameValue = Nothing
            customerEmailValue = Nothing
            numLicenseValue = Nothing
            purchasedOnValue = Nothing
            validUntilValue = Nothing
            activationIdValue = Nothing
            validFromValue = Nothing
            validUntilDispValue = Nothing
            validFromDispValue = Nothing
            strLicType = Nothing
            strRegCustName = Nothing
            licenseEditionValue = Nothing
            intConfigType = Nothing
            strLicDispName = Nothing
            strTrialPeriod = Nothing
            newModuleContent = Nothing
            strGName = Nothing
            strSeat = Nothing
            moduleContent = Nothing
            sVals0 = Nothing
            passwordContent = Nothing
            arrLicInfoDetails = Nothing
            intSubString = Nothing
            fileContent = Nothing
            actStream = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns True when the month/day/year text lies before today. GetDateDifference with
    ''' 'NOW_FIRST' subtracts today from the date, so any earlier date gives a negative day count; a
    ''' date three days ago gives -3 and True. Today or a later date gives False. Empty text, and
    ''' text that fails to parse (the counts then stay 0), also give False.
    ''' </summary>
    Public Function IsFutureDate(ByVal kmKqT As String) As Boolean
        Dim blnisEvalTImeOver As Boolean
        If kmKqT = "" Then
            blnisEvalTImeOver = False
        Else
            Dim Days As Short
            Dim months As Short
            Dim Years As Short
            GetDateDifference(kmKqT, "NOW_FIRST", Days, months, Years)
            If Years < 0 Or months < 0 Or Days < 0 Then
                blnisEvalTImeOver = True
            Else
                blnisEvalTImeOver = False
            End If
        End If
        IsFutureDate = blnisEvalTImeOver
    End Function

    ''' <summary>
    ''' Returns True when the month/day/year text is today or earlier. 'NOW_LAST' subtracts the date
    ''' from today, so only a later date gives a negative count and False. Empty text gives False.
    ''' Unparseable text gives True, because GetDateDifference then leaves the counts at 0.
    ''' </summary>
    Public Function IsPastDate(ByVal kmKqT As String) As Boolean
        Dim blnisEvalTImeOver As Boolean
        If kmKqT = "" Then
            blnisEvalTImeOver = False
        Else
            Dim Days As Short
            Dim months As Short
            Dim Years As Short
            GetDateDifference(kmKqT, "NOW_LAST", Days, months, Years)
            If Years < 0 Or months < 0 Or Days < 0 Then
                blnisEvalTImeOver = False
            Else
                blnisEvalTImeOver = True
            End If
        End If
        IsPastDate = blnisEvalTImeOver
    End Function

    ''' <summary>
    ''' Parses loggedDate as month/day/year with an optional hours:minutes part. It fills the ByRef
    ''' outputs with the whole-day, calendar-month and calendar-year differences from today, plus
    ''' hour and minute differences from the current time. 'NOW_FIRST' gives the date minus now; any
    ''' other value gives now minus the date. Returns True once all outputs are set. Empty input
    ''' returns False and leaves them untouched; any error is logged and returns False, with outputs
    ''' set only as far as the computation got.
    ''' </summary>
    Public Function GetDateDifference(ByVal loggedDate As String, ByVal nowFirstOrNowLast As String, ByRef pvntday As Short, ByRef pvntmnth As Short, ByRef pvntYear As Short, Optional ByRef loggedDateinHours As Integer = 0, Optional ByRef loggedDateinMinutes As Integer = 0) As Boolean
        Dim isNotEmptyString As Boolean
        Dim lpData1, lpData2 As Integer
        Dim TempLpData2, TempLpData1 As New System.Text.StringBuilder(10)
        Dim strDateSeparator As String
        Dim tempLoggedDate As DateTime
        Dim strTimeSeparator As String
        Dim tempArray, temparray0, tempArray1 As String()
        Try
            If Not String.IsNullOrEmpty(loggedDate) Then
                'Registration Date
                lpData2 = 10
                lpData1 = 10
                ' Only the first character of each current-culture separator is used.
                TempLpData1.Append(CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator)
                TempLpData2.Append(CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator)
                'Date separator.
                strDateSeparator = TempLpData1.Chars(0).ToString
                'Time separator.
                strTimeSeparator = TempLpData2.Chars(0).ToString

                'DATE
                tempArray = loggedDate.Split(" "c)
                ' The date part must use '/' and put the month first, whatever the culture. The
                ' month number becomes its invariant month name and is rejoined with the current
                ' culture's separators, so CDate, which parses under the current culture, reads
                ' the month by name. Month 3 and day 5 become 'March' and '5', which day-first
                ' cultures cannot swap.
                temparray0 = tempArray(0).Split("/"c)

                ' Only the first two colon-separated time parts are kept, so seconds are dropped,
                ' and anything after a second space, such as an AM/PM marker, is ignored.
                If tempArray.GetUpperBound(0) > 0 Then
                    'TIME
                    tempArray1 = tempArray(1).Split(":"c)
                    tempLoggedDate = CDate(CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(CInt(temparray0(0))) & strDateSeparator & temparray0(1) & strDateSeparator & temparray0(2) & _
                        " " & tempArray1(0) & strTimeSeparator & tempArray1(1))
                Else
                    ' Without a time the parsed value is midnight, so hour and minute differences
                    ' count from the start of that day.
                    tempLoggedDate = CDate(CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(CInt(temparray0(0))) & strDateSeparator & temparray0(1) & strDateSeparator & temparray0(2))
                End If

                If nowFirstOrNowLast = "NOW_FIRST" Then
                    ' The day count uses dates only. The month count compares calendar months and
                    ' ignores days, so the last day of one month against the first of the next
                    ' gives 1 day and 1 month. The year count ignores months. CShort throws past
                    ' 32767 days, which the Catch handles.
                    pvntday = CShort(tempLoggedDate.Date.Subtract(DateTime.Now.Date).TotalDays)
                    pvntmnth = CShort((tempLoggedDate.Year - DateTime.Now.Year) * 12 + tempLoggedDate.Month - DateTime.Now.Month)
                    pvntYear = CShort((tempLoggedDate.Year - DateTime.Now.Year))

                    ' Hours and minutes use full timestamps and are rounded by CInt, which rounds
                    ' halves to even.
                    loggedDateinHours = CInt(tempLoggedDate.Subtract(DateTime.Now).TotalHours)

                    loggedDateinMinutes = CInt(tempLoggedDate.Subtract(DateTime.Now).TotalMinutes)
                Else
                    pvntday = CShort(DateTime.Now.Date.Subtract(tempLoggedDate.Date).TotalDays)
                    pvntmnth = CShort((((DateTime.Now.Year - tempLoggedDate.Year) * 12)) + DateTime.Now.Month - tempLoggedDate.Month)
                    pvntYear = CShort((DateTime.Now.Year - tempLoggedDate.Year))

                    loggedDateinHours = CInt(DateTime.Now.Subtract(tempLoggedDate).TotalHours)
                    loggedDateinMinutes = CInt(DateTime.Now.Subtract(tempLoggedDate).TotalMinutes)
                End If
                isNotEmptyString = True
            End If
            Return isNotEmptyString
        Catch ex As Exception
            WriteLog(LogFilePath, Err.Number, ex.Message, "mMain-FennodexStartModule", "GetDateDiffValues")
            isNotEmptyString = False
            Return isNotEmptyString
        Finally
            isNotEmptyString = Nothing
            TempLpData2 = Nothing
            TempLpData1 = Nothing
            lpData2 = Nothing
            lpData1 = Nothing
            strDateSeparator = Nothing
            strTimeSeparator = Nothing
            tempArray = Nothing
            temparray0 = Nothing
            tempArray1 = Nothing
            tempLoggedDate = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Substring that tolerates a short source. It returns length characters from pos when the
    ''' source extends past them, the rest of the string when pos lies inside it, and an empty
    ''' string when pos is at or past the end. 'ABCDE', 3, 5 gives 'DE'; 'ABC', 3, 1 gives ''. A
    ''' null src or a negative pos still throws.
    ''' </summary>
    Public Function SafeSubstring(ByVal src As String, ByVal pos As Integer, ByVal length As Integer) As String
        Dim result As String = String.Empty
        If (src.Length > pos + length) Then
            result = src.Substring(pos, length)
        ElseIf (src.Length > pos) Then
            result = src.Substring(pos)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Turns stored month/day/year text into the current culture's long date pattern, so the
    ''' activation functions can parse it with CDate under that culture. The date part is parsed
    ''' with the invariant culture, which reads slash-separated text month first, and any time of
    ''' day is dropped. Errors are logged and return Nothing.
    ''' </summary>
    Public Function GetCultureDateText(ByVal ValidFrom As String) As String
        Dim LpData1, LpData2 As Integer
        Dim tempTime As DateTime
        Dim dtResult As String = Nothing
        Dim TempLpData2, TempLpData1 As New System.Text.StringBuilder(10)
        Dim strDateSeparator, strTimeSeparator As String
        Dim temparray0, tempArray, tempArray1 As String()
        Dim tempDate As DateTime
        Try
            If Not String.IsNullOrEmpty(ValidFrom) Then
                'Registration Date
                LpData2 = 10
                LpData1 = 10
                TempLpData1.Append(CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator)
                TempLpData2.Append(CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator)
                'Date separator.
                strDateSeparator = TempLpData1.Chars(0).ToString
                'Time separator.
                strTimeSeparator = TempLpData2.Chars(0).ToString

                'DATE
                tempArray = ValidFrom.Split(" "c)
                temparray0 = tempArray(0).Split("/"c)
                If temparray0.Length = 1 Then
                    tempDate = Convert.ToDateTime(tempArray(0), CultureInfo.CurrentCulture)
                    temparray0 = New String() {CStr(tempDate.Month), CStr(tempDate.Day), CStr(tempDate.Year)}
                End If

                If tempArray.GetUpperBound(0) > 0 Then
                    'TIME
                    tempArray1 = tempArray(1).Split(CChar(strTimeSeparator))

                    tempTime = Convert.ToDateTime(tempArray(0), CultureInfo.InvariantCulture)
                    ' The long date pattern carries no time, so the result is a date only.
                    dtResult = tempTime.ToString(CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern)

                Else
                    tempTime = Convert.ToDateTime(tempArray(0), CultureInfo.InvariantCulture)
                    dtResult = tempTime.ToString(CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern)
                End If
            End If
        Catch ex As Exception
            WriteLog(LogFilePath, Err.Number, ex.Message, "mMain-FennodexStartModule", "GetDateinCurrentCultureFormat")
        End Try
        Return dtResult
    End Function

    ''' <summary>
    ''' Formats month/day/year text as the invariant month name, day and year separated by spaces;
    ''' month 3 gives 'March' followed by the day and year. Any time part is dropped. Empty input
    ''' returns Nothing. A non-numeric month or missing parts throw to the caller, since there is no
    ''' Try here.
    ''' </summary>
    Public Function GetDisplayDate(ByVal purchasedOn As String) As String
        Dim dtPResult As String = Nothing
        Dim TempLpData1, TempLpData2 As New System.Text.StringBuilder(10)

        If Not String.IsNullOrEmpty(purchasedOn) Then
            Dim tempArray As String()
            tempArray = purchasedOn.Split(" "c)
            Dim temparray0 As String() = tempArray(0).Split("/"c)
            dtPResult = CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(CInt(temparray0(0))) & " " & temparray0(1) & " " & temparray0(2)
        End If
        Return dtPResult
    End Function

    ''' <summary>
    ''' Creates a DirectoryEntry for the LDAP path, passing the credentials and authentication type
    ''' only when a user name is supplied, so otherwise the process's own identity is used. Returns
    ''' True once the object is built; an empty path returns False without touching MyDirectory.
    ''' Building the object does not contact the directory, so bind errors surface later, when a
    ''' property is first read.
    ''' </summary>
    Public Function TryOpenDirectoryEntry(ByVal strLdapPath As String, ByVal strUserName As String, ByVal strpassword As String, ByVal authenticationType As AuthenticationTypes, ByRef MyDirectory As DirectoryEntry) As Boolean
        Dim isOEOSucces As Boolean
        Try
            If Not String.IsNullOrEmpty(strLdapPath) Then
                ' VB string comparison treats Nothing as equal to '', so a null user name also
                ' takes the identity-only constructor.
                If strUserName = "" Then
                    MyDirectory = New DirectoryEntry(strLdapPath)
                Else
                    MyDirectory = New DirectoryEntry(strLdapPath, strUserName, strpassword, authenticationType)
                End If
                isOEOSucces = True
            End If
        Catch ex As Exception
            WriteLog(LogFilePath, Err.Number, ex.Message, "mMain-FennodexStartModule", "OpenDirectoryEntryObject")
            MessageBox.Show(ex.Message, ProductName & " - ODEO", MessageBoxButtons.OK, MessageBoxIcon.Information)
            isOEOSucces = False
        End Try
        Return isOEOSucces
    End Function

    ''' <summary>
    ''' Sets up a searcher with the given scope, attribute list and filter but does not run it. If
    ''' setup throws, for example on a null attribute array passed to AddRange, it logs the error,
    ''' shows it and returns False.
    ''' </summary>
    Public Function TryCreateDirectorySearcher(ByVal DirectoryEntryObjName As DirectoryEntry, ByVal searchScope As SearchScope, ByVal ProperyToLoad As String(), ByVal filterAttribute As String, ByRef directorySearcher As DirectorySearcher) As Boolean
        Dim isODSSucces As Boolean
        Try
            directorySearcher = New DirectorySearcher(DirectoryEntryObjName)
            With directorySearcher
                .SearchScope = searchScope
                .PropertiesToLoad.AddRange(ProperyToLoad)
                ' A nonzero page size makes the searcher page through results instead of stopping
                ' at the server's size limit.
                .PageSize = 1000
                .Filter = filterAttribute
            End With
            isODSSucces = True
        Catch ex As Exception
            WriteLog(LogFilePath, Err.Number, ex.Message, "mMain-FennodexStartModule", "OpenDirectorySearcher")
            MessageBox.Show(ex.Message, ProductName & " - ODS", MessageBoxButtons.OK, MessageBoxIcon.Information)
            isODSSucces = False
        End Try
        Return isODSSucces
    End Function

    Public Function IsValidMailAddress(ByVal InputEmail As String) As Boolean
        Dim isValidAddress As Boolean = False
        Dim emailContent As String() = New String() {}

        Try
            Dim strRegExp As String
            strRegExp = "^(?("")("".+?""@)|(([0-9a-zA-Z]((\.(?!\.))|[-!#\$%&'\*\+/=\?\^`\{\}\|~\w])*)(?<=[0-9a-zA-Z])@))(?(\[)(\[(\d{1,3}\.){3}\d{1,3}\])|(([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2,6}))$"

            isValidAddress = Regex.IsMatch(InputEmail, strRegExp)

        Catch ex As Exception
            WriteLog(LogFilePath, Err.Number, ex.Message, "mMain-FennodexStartModule", "IsValidMailAddress")
            MessageBox.Show(ex.Message, ProductName & " IVMA", MessageBoxButtons.OK, MessageBoxIcon.Information)
            isValidAddress = False
        Finally
            IsValidMailAddress = isValidAddress
        End Try
    End Function

    Private Function GetDefaultNamingContextEx(ByVal strADPath As String, ByVal strUserName As String, ByVal strPassword As String) As String
        Dim strDefaultNamingContext As String = String.Empty
        Dim strLdapPath As String = String.Empty
        Dim objParameterRootdse As DirectoryEntry = Nothing
        Try
            If String.IsNullOrEmpty(strADPath) Then
                strLdapPath = "LDAP://rootDSE"
            Else
                strLdapPath = "LDAP://" + strADPath + "/rootDSE"
            End If

            If TryOpenDirectoryEntry(strLdapPath, strUserName, strPassword, AuthenticationTypes.Secure, objParameterRootdse) Then
                ' Reading the property is what binds to the directory, so credential or network
                ' errors are raised here and handled by the Catch.
                strDefaultNamingContext = objParameterRootdse.Properties("defaultNamingContext")(0).ToString()
                If Not String.IsNullOrEmpty(strDefaultNamingContext) Then
                    If String.IsNullOrEmpty(strADPath) Then
                        strLdapPath = "LDAP://" + strDefaultNamingContext
                    Else
                        strLdapPath = "LDAP://" + strADPath + "/" + strDefaultNamingContext
                    End If
                    objParameterRootdse.Close()
                    objParameterRootdse = Nothing
                End If
            End If

        Catch ex As Exception
            WriteLog(LogFilePath, Err.Number, ex.Message, "mMain-FennodexStartModule", "GetDefaultNamingContextEx")
            MessageBox.Show(ex.Message, ProductName & "GDNCEX", MessageBoxButtons.OK, MessageBoxIcon.Information)
            strLdapPath = String.Empty
        Finally
            If objParameterRootdse IsNot Nothing Then
                objParameterRootdse.Close()
                objParameterRootdse = Nothing
            End If
            ' The result is decided in Finally, so an empty naming context overrides any path
            ' built so far.
            If String.IsNullOrEmpty(strDefaultNamingContext) Then strLdapPath = String.Empty
            GetDefaultNamingContextEx = strLdapPath
        End Try
    End Function

    ''' <summary>
    ''' Binds with the current process identity, because an empty user name makes
    ''' TryOpenDirectoryEntry skip the credentials.
    ''' </summary>
    Public Function GetDefaultNamingContext(ByVal strADPath As String) As String
        On Error Resume Next
        Return GetDefaultNamingContextEx(strADPath, String.Empty, String.Empty)
    End Function

    ''' <summary>
    ''' Maps an object-type label to an LDAP filter. The first four labels match case-insensitively,
    ''' 'Public Folder' only in exact case, and anything else gets a filter for all mail-enabled
    ''' users, contacts, groups and public folders. Mailbox users are told apart from other
    ''' mail-enabled users by whether homeMDB or msExchHomeServerName is set.
    ''' </summary>
    Public Function GetLdapFilter(ByVal strObjectType As String) As String
        Dim strFilter As String = String.Empty
        Try
            If (String.Compare(strObjectType, "Mailbox-Enabled User", True) = 0) Then
                strFilter = "(&(objectCategory=person)(objectClass=user)(|(homeMDB=*)(msExchHomeServerName=*)))"

            ElseIf (String.Compare(strObjectType, "Mail-Enabled User", True) = 0) Then
                strFilter = "(&(mailnickname=*)(|(&(objectCategory=person)(objectClass=user)(!(homeMDB=*))(!(msExchHomeServerName=*)))))"

            ElseIf (String.Compare(strObjectType, "Mail-Enabled Group", True) = 0) Then
                strFilter = "(&(mailnickname=*)(|(&(objectCategory=group)(!(homeMDB=*))(!(msExchHomeServerName=*)))))"

            ElseIf (String.Compare(strObjectType, "Contact", True) = 0) Then
                strFilter = "(&(objectCategory=person)(objectClass=contact))"

            ElseIf (String.Compare(strObjectType, "Public Folder") = 0) Then
                strFilter = "(&(objectCategory=publicFolder)(objectClass=publicFolder)(|(homeMDB=*)(msExchHomeServerName=*)))"
            Else
                strFilter = "(&(&(& (mailnickname=*) (|(&(objectCategory=person)(objectClass=user)(!(homeMDB=*))(!(msExchHomeServerName=*)))(&(objectCategory=person)(objectClass=user)(|(homeMDB=*)(msExchHomeServerName=*)))(&(objectCategory=person)(objectClass=contact))(objectCategory=group)(objectCategory=publicFolder)))))"
            End If
            GetLdapFilter = strFilter

        Catch ex As Exception
            WriteLog(LogFilePath, Err.Number, ex.Message, "mMain-FennodexStartModule", "GetLDAPFilterString")
            MessageBox.Show(ex.Message, ProductName & "GLDAP", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GetLdapFilter = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Appends Msg at the end of the box as 10-point regular black text. Moving the caret to the
    ''' end with nothing selected makes SelectedText insert there, using the selection font and
    ''' color; the caret is moved to the end again afterwards. A new Font object is created on each
    ''' call.
    ''' </summary>
    Public Sub AppendNormalText(ByVal Msg As String, ByVal RichTextBox As RichTextBox)
        With RichTextBox
            .SelectionStart = Len(.Text)
            .SelectionFont = New System.Drawing.Font("Tahoma", 10, FontStyle.Regular)
            .SelectionColor = Color.Black
            .SelectedText = Msg
            .SelectionStart = Len(.Text)
        End With
    End Sub

    Public Function IsValidMailId(ByVal InputEmail As String) As Boolean
        Dim isValidAddress As Boolean = False
        Dim emailContent As String() = New String() {}

        Try
            If Not String.IsNullOrEmpty(InputEmail) = True Then
                ' Trim the Input
                InputEmail = InputEmail.Trim()

                ' The loop runs at most once; it lets each failed rule leave with Exit While while
                ' the result is still False.
                While InputEmail.Length > 0
                    ' Check whether the content contains "@"
                    If Not InputEmail.Contains("@") Then
                        Exit While
                    End If

                    ' Check whether the first character is "."
                    If InputEmail.StartsWith(".") Then
                        Exit While
                    End If

                    ' Check End
                    If InputEmail.EndsWith(".") Then
                        Exit While
                    End If

                    ' Check whether the content contains ".."
                    If InputEmail.Contains("..") Then
                        Exit While
                    End If

                    ' Start
                    If InputEmail.StartsWith("@") Then
                        Exit While
                    End If

                    ' Check whether the content contains "@" at the last.
                    If InputEmail.EndsWith("@") Then
                        Exit While
                    End If

                    ' Splitting the input via "@" and load to the array
                    emailContent = InputEmail.Split(CChar("@"))

                    ' More than one '@' splits into three or more parts, giving an upper bound
                    ' above 1.
                    If emailContent.GetUpperBound(0) > 1 Then
                        Exit While
                    End If

                    ' Checking for "." in domain
                    If Not emailContent(1).Contains(".") Then
                        Exit While
                    End If

                    ' Check whether the domain part starts with "-"
                    If emailContent(1).StartsWith("-") Then
                        Exit While
                    End If

                    ' checking for dot before the "@"
                    If emailContent(0).EndsWith(".") Then
                        Exit While
                    End If

                    ' Reached only when every rule above passed.
                    isValidAddress = True
                    Exit While

                End While
            End If

        Catch ex As Exception
            WriteLog(LogFilePath, Err.Number, ex.Message, "mMain-FennodexStartModule", "IsValidMailID")
            isValidAddress = False
        Finally
            IsValidMailId = isValidAddress
        End Try
    End Function

    ''' <summary>
    ''' Same as AppendNormalText but in bold.
    ''' </summary>
    Public Sub AppendBoldText(ByVal Msg As String, ByVal RichTextBox As RichTextBox)
        With RichTextBox
            .SelectionStart = Len(.Text)
            .SelectionFont = New System.Drawing.Font("Tahoma", 10, FontStyle.Bold)
            .SelectionColor = Color.Black
            .SelectedText = Msg
            .SelectionStart = Len(.Text)
        End With
    End Sub

#Region " Auditing "

    ''' <summary>
    ''' Function to log error to that file
    ''' </summary>
    ''' <param name="Callee">Name of the function</param>
    ''' <remarks></remarks>
    Public Sub WriteLog(ByVal strLogPath As String, ByVal ErrorNumber As Integer, ByVal Msg As String, ByVal strSource As String, ByVal Callee As String)

        ' Appends one line to strLogPath: the date as two-digit month and day with a four-digit
        ' year, the time as 24-hour two-digit fields, then source-callee, the error number and the
        ' message separated by tabs. WriteLogHeader runs first, so a new file gets its header
        ' before this line. A blank path skips everything.
        Dim intFileNumber As Short
        On Error GoTo ErrorHandler2

        If Not IsBlank(strLogPath) Then
            ' creates file, if it does not exist
            WriteLogHeader(strLogPath)

            'Calls up a new free file number.
            intFileNumber = CShort(FreeFile())

            'Opens the log for appending.
            'If it does not exist, it is created.
            'If it does exist, new lines are added at the end.
            FileOpen(intFileNumber, strLogPath, OpenMode.Append)

            Dim intPadding As Short = CShort(90 - Len(strSource & "-" & Callee))

            'Date
            Print(intFileNumber, Format(Month(Now), "0#") & "-" & Format(DateAndTime.Day(Now), "0#") & "-" & Format(Year(Now), "####"))
            'Time
            Print(intFileNumber, " " & Format(Hour(Now), "0#") & ":" & Format(Minute(Now), "0#") & ":" & Format(Second(Now), "0#"))
            'Printing ProdName-Function
            PrintLine(intFileNumber, Space(3) & strSource & "-" & Callee & vbTab & CStr(ErrorNumber) & vbTab & Msg)

        End If
' Reached on success by falling through, and on error through the Resume below; intFileNumber is
' still 0 when no file was opened, so nothing is closed then.
ErrorHandler:
        'Closing the log
        If intFileNumber <> 0 Then FileClose(intFileNumber)
        Exit Sub
        'Handling the Error
ErrorHandler2:
        ' Resume clears the error and continues at ErrorHandler, so a failure anywhere still
        ' closes the file and is never raised to the caller.
        Resume ErrorHandler

    End Sub

    ''' <summary>
    ''' Private To This Project : Used In Many Proc To Create A New Audit Log And Add A Heading
    ''' </summary>
    ''' <param name="lAudStrPath"></param>
    ''' <remarks></remarks>
    Public Sub WriteLogHeader(ByRef lAudStrPath As String)

        ' Opens the log for append, creating it if needed, and writes a header with ProductName,
        ' ProductVersion, ReportHeader, the computer name and the OS name only when the file did
        ' not exist before. With Resume Next each failing statement is skipped silently, for
        ' example in an unwritable folder, and WriteLog's own open then fails and is handled
        ' there.
        On Error Resume Next

        Dim isNewFile As Boolean
        Dim intCurrentFileNumb As Short

        ' Taken before the open below; WriteLog takes its own file number only after this routine
        ' closes its file.
        intCurrentFileNumb = CShort(FreeFile())

        '------------------------------------------------

        isNewFile = Len(Dir(lAudStrPath, FileAttribute.ReadOnly Or FileAttribute.Hidden Or FileAttribute.System)) = 0

        '------------------------------------------------
        'Opens lAudStrPath for writing as intCurrentFileNumb.
        'If it does not exist, it is created.
        'If it does exist, new lines are added at the end.

        FileOpen(intCurrentFileNumb, lAudStrPath, OpenMode.Append)

        ' Existence is tested with Dir, including read-only, hidden and system files, before the
        ' open creates the file; that order is what makes isNewFile true only for a brand-new log.
        If isNewFile Then

            'Title & Return

            PrintLine(intCurrentFileNumb, Space(24) & ProductName & Space(1) & "v" & ProductVersion & Space(1))
            PrintLine(intCurrentFileNumb, "-----------------------------------------------------------------------------------------------------------")
            PrintLine(intCurrentFileNumb, ReportHeader)
            PrintLine(intCurrentFileNumb, "-----------------------------------------------------------------------------------------------------------")

            'Current Server name
            PrintLine(intCurrentFileNumb, "Current Server   : " & Environ("COMPUTERNAME"))
            'Current Server OS
            PrintLine(intCurrentFileNumb, "Operating System : " & My.Computer.Info.OSFullName)
            PrintLine(intCurrentFileNumb, "-----------------------------------------------------------------------------------------------------------")
            PrintLine(intCurrentFileNumb)
        End If


        FileClose(intCurrentFileNumb)

    End Sub

#End Region

    ''' <summary>
    ''' Determines whether the specified file name is empty.
    ''' </summary>
    Public Function IsBlank(ByVal strFileName As String) As Boolean
        ' Trim of Nothing gives an empty string in VB, so a null path also counts as blank.
        If Trim(strFileName) = "" Then
            IsBlank = True
        Else
            IsBlank = False
        End If
    End Function
End Module
End Namespace
