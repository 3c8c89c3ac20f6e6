' Resolves semicolon-separated recipient entries in rich text boxes against Active Directory and
' opens dialogs for picking recipients, looking up mail addresses by common name and common names
' by mail address. GetDisplayNames first marks entries that aren't valid mail addresses in red,
' underlined text, then resolves each one through ShowCheckNameDialog, which runs the prefix
' search in SearchNames and opens CheckNamesDialog when the match isn't unique. All three
' directory queries combine one base filter for mail-enabled users and groups with a clause whose
' value passes through EscapeLdapFilterValue, search the subtree of the default naming context for
' only cn and mail, and release the searcher, results and entry in Finally. Errors are logged with
' ModuleName, shown in a message box and turned into False, empty or unchanged results instead of
' being rethrown.
Imports System.Collections.ObjectModel
Imports System.DirectoryServices

Namespace Licensing
Public Class DirectoryLookup

    ''' <summary>
    ''' Module tag passed to LicenseUtilities.WriteLog by every error handler in this class.
    ''' </summary>
    Private Const ModuleName As String = "ActiveDirectory"

#Region "Functions"
    ''' <summary>
    ''' Returns the Boolean result as the string "True" or "False". Because success is overwritten
    ''' on every pass of the second loop, the value reflects the last entry handled, except that
    ''' deleted entries leave it unchanged. Empty box text gives "False".
    ''' </summary>
    Public Function GetDisplayNames(ByRef recipientBox As RichTextBox) As String
        Dim success As Boolean = False

        Try
            If Not String.IsNullOrEmpty(recipientBox.Text) Then
                Dim entries() As String = recipientBox.Text.Split(";"c)
                Dim position As Integer
                Dim underlineFont As Font

                ' Search start for IndexOf, so that two identical entries select successive
                ' occurrences rather than the first one twice.
                position = 0

                For Each entry As String In entries
                    If Not String.IsNullOrEmpty(entry) Then
                        ' Valid addresses keep their formatting. Only unresolved names are
                        ' highlighted.
                        If LicenseUtilities.IsValidMailAddress(entry) Then

                            Continue For
                        Else

                            ' nur für Richtext Box
                            underlineFont = New Drawing.Font(Windows.Forms.Control.DefaultFont, FontStyle.Underline)
                            recipientBox.Select(recipientBox.Text.IndexOf(entry, position), entry.Length)
                            ' Moves past the highlighted entry so the next IndexOf starts after
                            ' it.
                            position = recipientBox.SelectionStart + recipientBox.SelectionLength
                            recipientBox.SelectionColor = Drawing.Color.Red
                            recipientBox.SelectionFont = underlineFont
                        End If
                    End If
                Next

                ' The first pass changed only formatting, not text, so the scan starts again from
                ' the beginning.
                position = 0
                For Each entry As String In entries
                    Dim displayName As String
                    Dim deleteRequested As Boolean
                    Dim entryFont As Font

                    displayName = String.Empty
                    deleteRequested = False

                    ' Unlike the first loop, empty entries aren't skipped. One that isn't a valid
                    ' address reaches ShowCheckNameDialog, which ignores empty names, so
                    ' displayName stays empty and success becomes False.
                    If LicenseUtilities.IsValidMailAddress(entry) Then
                        displayName = entry
                        success = True
                    Else
                        ' The trimmed text is searched in the directory, but the untrimmed entry
                        ' is what gets selected and replaced below.
                        ShowCheckNameDialog(entry.Trim(), displayName, deleteRequested)
                    End If

                    If deleteRequested Then
                        ' Removes only the entry text and leaves its separator. position stays at
                        ' the deletion point because the following text has shifted left onto it.
                        recipientBox.Select(recipientBox.Text.IndexOf(entry, position), entry.Length)
                        position = recipientBox.SelectionStart
                        recipientBox.SelectedText = String.Empty
                    Else
                        If Not String.IsNullOrEmpty(displayName) Then
                            entryFont = New Drawing.Font(Windows.Forms.Control.DefaultFont, FontStyle.Underline)
                            ' Replaces the entry with the resolved name and restyles it. Example:
                            ' entry "Smi" at index 10 resolved to "Smith, John" (11 chars) gives
                            ' position 21, and the selection is reset to 10 through 21 for
                            ' styling.
                            recipientBox.Select(recipientBox.Text.IndexOf(entry, position), entry.Length)
                            position = recipientBox.SelectionStart + displayName.Length
                            recipientBox.SelectedText = displayName
                            recipientBox.SelectionStart = position - displayName.Length
                            recipientBox.SelectionLength = displayName.Length
                            ' Resets the red colour applied in the first pass to the normal window
                            ' text colour.
                            recipientBox.SelectionColor = System.Drawing.SystemColors.WindowText
                            recipientBox.SelectionFont = entryFont
                            ' Puts the caret at the end with a regular font so text typed
                            ' afterwards isn't underlined.
                            recipientBox.SelectionStart = recipientBox.Text.Length
                            entryFont = New Drawing.Font(Windows.Forms.Control.DefaultFont, FontStyle.Regular)
                            recipientBox.SelectionFont = entryFont

                            success = True
                        Else
                            success = False
                        End If

                    End If
                Next
            End If
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, ModuleName, "GetDisplayNames")
            System.Windows.Forms.MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - GDN", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Assigned in Finally so a value is returned even after an exception.
            GetDisplayNames = CStr(success)
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when CheckNamesDialog was shown. Exactly one match writes its first cn
    ''' into displayName without a dialog. A failed search clears displayName. Zero or several
    ''' matches let the user choose, prefilled with the incoming displayName and deleteRequested.
    ''' </summary>
    Public Function ShowCheckNameDialog(ByVal searchName As String, ByRef displayName As String, ByRef deleteRequested As Boolean) As Boolean

        Dim shown As Boolean = False
        Dim dialog As CheckNamesDialog
        Dim results As SearchResultCollection = Nothing

        Try
            If Not String.IsNullOrEmpty(searchName) Then
                Dim found As SearchResult

                ' SearchNames hands the result collection to this method, which disposes it in
                ' Finally.
                If SearchNames(results, searchName) Then
                    If results.Count = 0 Or results.Count > 1 Then
                        dialog = New CheckNamesDialog()

                        dialog.SelectedRecipient = displayName
                        dialog.DeleteRequested = deleteRequested
                        dialog.SearchResults = results
                        dialog.SearchName = searchName

                        dialog.ShowDialog()

                        ' Choices are copied back only when the dialog reports a result. Otherwise
                        ' the caller's values stay as passed in.
                        If dialog.DialogResult <> Windows.Forms.DialogResult.None Then
                            displayName = dialog.SelectedRecipient
                            deleteRequested = dialog.DeleteRequested
                        End If

                        shown = True
                    Else
                        If results.Count = 1 Then
                            For Each found In results
                                ' Takes the first value of the cn attribute, one of the two
                                ' attributes the search loads.
                                displayName = found.Properties("cn")(0)


                                Exit For
                            Next
                        End If
                    End If
                Else
                    displayName = String.Empty
                End If
            End If
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, ModuleName, "ShowCheckNameDialog")
            System.Windows.Forms.MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - SCND", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ShowCheckNameDialog = shown
            If dialog IsNot Nothing Then dialog.Dispose()
            If results IsNot Nothing Then results.Dispose()
            dialog = Nothing
        End Try

    End Function

    ''' <summary>
    ''' The caller's collection preselects recipients in the picker. It is replaced only when the
    ''' user confirms with OK, and Using disposes the dialog on every path.
    ''' </summary>
    Public Function ShowBrowseForRecipients(ByVal text1 As String, ByVal text2 As String, ByVal text3 As String, ByVal text4 As String, ByVal text5 As String, ByVal flags As Long, ByRef recipients As Collection(Of EndpointInfo)) As Boolean

        Try
            Using dialog As New RecipientPickerDialog(text1, text2, text3, text4, text5, flags)
            dialog.SelectedRecipients = recipients

            dialog.ShowDialog()

            If dialog.DialogResult = Windows.Forms.DialogResult.OK Then
                recipients = dialog.SelectedRecipients
                ShowBrowseForRecipients = True
            Else
                ShowBrowseForRecipients = False
            End If
            End Using
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, ModuleName, "ShowBrowseForReceipients")
            System.Windows.Forms.MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - SBFRD", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ShowBrowseForRecipients = False
        Finally

        End Try

    End Function

    ''' <summary>
    ''' value1 to value3 and the optional extras only feed the dialog constructor. Like the simpler
    ''' overload, only recipients is written back, and only on OK.
    ''' </summary>
    Public Function ShowBrowseForRecipients(ByVal text1 As String, ByVal text2 As String, ByVal text3 As String, ByVal text4 As String, ByVal text5 As String, ByVal flags As Long, ByRef value1 As String, ByRef value2 As String, ByRef value3 As String, ByRef recipients As Collection(Of EndpointInfo), Optional ByVal extra1 As String = Nothing, Optional ByVal extra2 As String = Nothing) As Boolean

        Try
            Using dialog As New RecipientPickerDialog(text1, text2, text3, text4, text5, value1, value2, value3, flags, extra1, extra2)
            dialog.SelectedRecipients = recipients

            dialog.ShowDialog()

            If dialog.DialogResult = Windows.Forms.DialogResult.OK Then
                recipients = dialog.SelectedRecipients
                Return True
            Else
                Return False
            End If
            End Using

        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, ModuleName, "ShowBrowseForReceipientsDialog")
            System.Windows.Forms.MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - SBRD", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        Finally

        End Try

    End Function

    ' Ermitteln der Eigenschaft E-Mail-Adresse des angegebenen Active Directory-Objektes
    Public Function GetEmailAddressForADObject(ByVal name As String, ByRef address As String) As Boolean
        ' Wraps one name as a single-element array for GetEmailAddressesForADObjects and returns
        ' the first address found.
        Dim result As Boolean = False

        Try
            Dim names As String()
            Dim addresses As String()

            ReDim names(0)
            ' Starts as an empty array. It is resized by the callee only when something matches;
            ' otherwise it is set to Nothing and the call returns False, so addresses(0) isn't
            ' reached.
            ReDim addresses(-1)

            names(0) = name

            If GetEmailAddressesForADObjects(names, addresses) Then
                name = names(0)
                address = addresses(0)
                result = True
            End If
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, ModuleName, "GetEMailAddressForADObjects")
            System.Windows.Forms.MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - GEMADO", MessageBoxButtons.OK, MessageBoxIcon.Information)
            result = False
        End Try

        Return result
    End Function

    ' Ermitteln der Eigenschaft E-Mail-Adresse des angegebenen Active Directory-Objektes
    Public Function GetEmailAddressesForADObjects(ByVal names() As String, ByRef addresses() As String) As Boolean

        ' Builds an OR of exact cn matches over all names and returns the mail value of every hit.
        ' Addresses come in directory result order and their count follows the matches, not names.
        ' No hits sets addresses to Nothing and returns False.
        Dim mailAddress As String = String.Empty
        Dim nameFilter As String = String.Empty
        Dim filter As String = String.Empty
        Dim namingContext As String = String.Empty
        Dim result As Boolean = False
        Dim index As Integer = 0
        Dim entry As DirectoryEntry = Nothing
        Dim searcher As DirectorySearcher = Nothing
        Dim found As SearchResult
        Dim results As SearchResultCollection = Nothing

        Try

            If names.Length > 0 Then
                For index = 0 To names.GetUpperBound(0)
                    ' Example: names {"A", "B*"} produce "(cn=A)(cn=B\2a)", wrapped below as
                    ' "(|(cn=A)(cn=B\2a))".
                    nameFilter = nameFilter & "(cn=" & EscapeLdapFilterValue(names(index)) & ")"
                Next

                nameFilter = "(|" & nameFilter & ")"
            End If

            ' With an empty names array no name clause exists, so the base filter alone returns
            ' every mail-enabled object.
            If Not String.IsNullOrEmpty(nameFilter) Then
                ' The base filter accepts users with a mailbox (homeMDB or msExchHomeServerName
                ' set), users without one but with a mailnickname, and groups with a mailnickname.
                ' It is ANDed with the name clause.
                filter = "(&(|(&(objectCategory=person)(objectClass=user)(|(homeMDB=*)(msExchHomeServerName=*)))(&(mailnickname=*)(|(&(objectCategory=person)(objectClass=user)(!(homeMDB=*))(!(msExchHomeServerName=*)))))(&(mailnickname=*)(|(&(objectCategory=group)(!(homeMDB=*))(!(msExchHomeServerName=*))))))" & nameFilter & ")"
            Else
                filter = "(|(&(objectCategory=person)(objectClass=user)(|(homeMDB=*)(msExchHomeServerName=*)))(&(mailnickname=*)(|(&(objectCategory=person)(objectClass=user)(!(homeMDB=*))(!(msExchHomeServerName=*)))))(&(mailnickname=*)(|(&(objectCategory=group)(!(homeMDB=*))(!(msExchHomeServerName=*))))))"
            End If

            namingContext = LicenseUtilities.GetDefaultNamingContext(String.Empty)

            If LicenseUtilities.TryOpenDirectoryEntry(namingContext, String.Empty, String.Empty, AuthenticationTypes.Secure, entry) Then
                ' Only cn and mail are loaded, and the code below reads only these two.
                If LicenseUtilities.TryCreateDirectorySearcher(entry, SearchScope.Subtree, New String() {"cn", "mail"}, filter, searcher) Then
                    results = searcher.FindAll()

                    If results.Count > 0 Then
                        ' Sized to the hit count, since one name may match several objects or
                        ' none.
                        ReDim addresses(results.Count - 1)
                        index = 0
                        For Each found In results
                            ' Reads only the first mail value. An object with no mail value makes
                            ' this index fail, and the Catch then returns False.
                            mailAddress = found.Properties("mail")(0).ToString()

                            addresses(index) = mailAddress

                            mailAddress = String.Empty
                            index += 1
                        Next

                        result = True
                    Else
                        addresses = Nothing
                    End If
                End If

                If searcher IsNot Nothing Then searcher.Dispose()
            End If

            If entry IsNot Nothing Then entry.Close()

        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, ModuleName, "GetEMailAddressForADObjects")
            System.Windows.Forms.MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - GMADO", MessageBoxButtons.OK, MessageBoxIcon.Information)
            result = False
        Finally
            If results IsNot Nothing Then results.Dispose()
            If searcher IsNot Nothing Then searcher.Dispose()
            If entry IsNot Nothing Then entry.Close()
            searcher = Nothing
            entry = Nothing
            results = Nothing
            GetEmailAddressesForADObjects = result
        End Try

    End Function

    ''' <summary>
    ''' Returns the cn of the first object whose mail equals the given address exactly. Empty input,
    ''' no match or an error all return an empty string.
    ''' </summary>
    Public Function GetDisplayNameOfEmailAddress(ByVal mailAddress As String) As String
        Dim displayName As String
        Dim namingContext As String = String.Empty
        Dim mailFilter As String = String.Empty
        Dim filter As String = String.Empty
        Dim found As Boolean = False
        Dim firstResult As SearchResult = Nothing
        Dim entry As DirectoryEntry = Nothing
        Dim searcher As DirectorySearcher = Nothing
        Dim results As SearchResultCollection = Nothing

        displayName = ""
        Try
            If String.IsNullOrEmpty(mailAddress) Then
                Return String.Empty
            End If

            ' The address is escaped so characters such as '*' or '(' match literally instead of
            ' acting as wildcards or grouping.
            mailFilter = "(|(mail=" & EscapeLdapFilterValue(mailAddress) & "))"
            filter = "(&(|(&(objectCategory=person)(objectClass=user)(|(homeMDB=*)(msExchHomeServerName=*)))(&(mailnickname=*)(|(&(objectCategory=person)(objectClass=user)(!(homeMDB=*))(!(msExchHomeServerName=*)))))(&(mailnickname=*)(|(&(objectCategory=group)(!(homeMDB=*))(!(msExchHomeServerName=*))))))" & mailFilter & ")"

            namingContext = LicenseUtilities.GetDefaultNamingContext(String.Empty)

            If LicenseUtilities.TryOpenDirectoryEntry(namingContext, String.Empty, String.Empty, AuthenticationTypes.Secure, entry) Then
                If LicenseUtilities.TryCreateDirectorySearcher(entry, SearchScope.Subtree, New String() {"cn", "mail"}, filter, searcher) Then
                    results = searcher.FindAll()

                    If results.Count > 0 Then
                        ' If several objects share the address, only the first result is used.
                        firstResult = results.Item(0)
                        displayName = firstResult.Properties("cn")(0).ToString()
                        found = True
                    End If
                End If

                If searcher IsNot Nothing Then searcher.Dispose()
            End If

            If entry IsNot Nothing Then entry.Close()

        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, ModuleName, "GetDisplayNameofEmailAddress")
            System.Windows.Forms.MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - GDNEA", MessageBoxButtons.OK, MessageBoxIcon.Information)
            found = False
        Finally
            If results IsNot Nothing Then results.Dispose()
            If searcher IsNot Nothing Then searcher.Dispose()
            If entry IsNot Nothing Then entry.Close()
            searcher = Nothing
            entry = Nothing
            results = Nothing
        End Try
        Return displayName
    End Function

    ''' <summary>
    ''' Address book with only a To box; Cc and Bcc are passed as Nothing.
    ''' </summary>
    Public Sub ShowAddressBook(ByRef toBox As System.Windows.Forms.RichTextBox, ByRef owner As Object)
        ShowAddressBook(toBox, Nothing, Nothing, owner)
    End Sub

    Public Sub ShowAddressBook(ByRef toBox As System.Windows.Forms.RichTextBox, ByRef ccBox As System.Windows.Forms.RichTextBox, ByRef owner As Object)
        ShowAddressBook(toBox, ccBox, Nothing, owner)
    End Sub

    Public Sub ShowAddressBook(ByRef toBox As System.Windows.Forms.RichTextBox, ByRef ccBox As System.Windows.Forms.RichTextBox, ByRef bccBox As System.Windows.Forms.RichTextBox, ByRef owner As Object)
        Try
            Dim dialog As New FindNamesDialog
            dialog.ToRichTextBox = toBox
            dialog.CcRichTextBox = ccBox
            dialog.BccRichTextBox = bccBox

            If owner IsNot Nothing Then
                ' The owner must be castable to IWin32Window. Any other object makes the cast
                ' throw, which the Catch reports.
                dialog.ShowDialog(CType(owner, System.Windows.Forms.IWin32Window))
            Else
                dialog.ShowDialog()
            End If

            dialog.Dispose()
            dialog = Nothing
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, ModuleName, "ShowAddressBookDialog")
            System.Windows.Forms.MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - SABD", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Prefix search on cn or mail: "Smi" produces "(|(cn=Smi*)(mail=Smi*))" inside the base
    ''' filter. On success the caller receives and must dispose results. The searcher and entry are
    ''' released here.
    ''' </summary>
    Private Function SearchNames(ByRef results As SearchResultCollection, ByVal searchText As String) As Boolean

        Dim namingContext As String = String.Empty
        Dim filter As String = String.Empty
        Dim success As Boolean = False
        Dim entry As DirectoryEntry = Nothing
        Dim searcher As DirectorySearcher = Nothing

        Try
            ' Bestücken des searchstringfilters mit den displaynames
            filter = "(&(|(&(objectCategory=person)(objectClass=user)(|(homeMDB=*)(msExchHomeServerName=*)))(&(mailnickname=*)(|(&(objectCategory=person)(objectClass=user)(!(homeMDB=*))(!(msExchHomeServerName=*)))))(&(mailnickname=*)(|(&(objectCategory=group)(!(homeMDB=*))(!(msExchHomeServerName=*))))))(|(cn=" & EscapeLdapFilterValue(searchText) & "*)(mail=" & EscapeLdapFilterValue(searchText) & "*)))"

            namingContext = LicenseUtilities.GetDefaultNamingContext(String.Empty)

            If LicenseUtilities.TryOpenDirectoryEntry(namingContext, String.Empty, String.Empty, AuthenticationTypes.Secure, entry) Then
                If LicenseUtilities.TryCreateDirectorySearcher(entry, SearchScope.Subtree, New String() {"cn", "mail"}, filter, searcher) Then
                    results = searcher.FindAll()

                    ' True means the search ran, not that it matched. ShowCheckNameDialog treats a
                    ' count of zero separately.
                    success = True
                End If

                If searcher IsNot Nothing Then searcher.Dispose()
            End If

            If entry IsNot Nothing Then entry.Close()

        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, ModuleName, "SearchNames")
            System.Windows.Forms.MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - SN", MessageBoxButtons.OK, MessageBoxIcon.Information)
            success = False
        Finally
            If searcher IsNot Nothing Then searcher.Dispose()
            If entry IsNot Nothing Then entry.Close()
            searcher = Nothing
            entry = Nothing
            SearchNames = success
        End Try

    End Function

    ''' <summary>
    ''' Escapes the filter's special characters as hex escapes. Null or empty input comes back
    ''' unchanged.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then
            Return value
        End If

        ' The backslash is replaced first so the backslashes introduced by the later replacements
        ' aren't escaped a second time. Example: "a*(b)" becomes "a\2a\28b\29".
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function
#End Region

End Class
End Namespace
