' Windows Forms dialog that searches the directory over LDAP for address-list entries and lets the
' user copy a chosen entry's name into To, Cc or Bcc rich text boxes that the caller hands in.
' Find picks a base filter from the combo choice, ANDs it with prefix clauses built from the
' search text boxes, then runs a subtree search and fills the list view, one row per result. Each
' row's key holds the mail value and its text holds the cn value; the To/Cc/Bcc buttons copy the
' text, while Properties passes both. The caller must set the rich text box properties before the
' form loads, because setup reads them to enable the Cc and Bcc buttons.
Imports System.DirectoryServices

Namespace Licensing
Public Class FindNamesDialog
    Private Const MODULE_NAME As String = " Pelvera.DirectoryServices.FindNamesDialog"
    ''' <summary>
    ''' CmdFind_Click matches these exact strings to choose a filter, so any change to the text must
    ''' be made there as well.
    ''' </summary>
    Private strFindNamesGALOption() As String = {"All Global Address List", "All Users", "All Groups", "All Contacts"}

    ''' <summary>
    ''' These point at the caller's controls and are written to, not copied; a Cc or Bcc left as
    ''' Nothing disables its button.
    ''' </summary>
    Private rtfTo As RichTextBox
    Private rtfCc As RichTextBox
    Private rtfBcc As RichTextBox


    Private Sub FindNamesDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        FindNamesDlgBoxSetup()

        ' Selecting the first option gives the SelectedIndex lookup in CmdFind_Click a valid index
        ' on the first Find.
        CboFindNamesin.Items.AddRange(strFindNamesGALOption)
        If CboFindNamesin.Items.Count > 0 Then
            CboFindNamesin.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Write-only hooks that take the caller's box; set them before the dialog loads so
    ''' FindNamesDlgBoxSetup sees them.
    ''' </summary>
    Friend WriteOnly Property ToRichTextBox() As RichTextBox
        Set(ByVal value As RichTextBox)
            rtfTo = value
        End Set
    End Property
    Friend WriteOnly Property CcRichTextBox() As RichTextBox
        Set(ByVal value As RichTextBox)
            rtfCc = value
        End Set
    End Property
    Friend WriteOnly Property BccRichTextBox() As RichTextBox
        Set(ByVal value As RichTextBox)
            rtfBcc = value
        End Set
    End Property

    ''' <summary>
    ''' Runs on load and at the start of every Find, so old results are dropped and the "no entries"
    ''' label is hidden before each search. Clearing columns before adding them keeps repeat calls
    ''' from stacking duplicate headers.
    ''' </summary>
    Private Sub FindNamesDlgBoxSetup()
        LblNoentries.Visible = False

        LvwRecipients.Items.Clear()
        LvwRecipients.Columns.Clear()

        LvwRecipients.View = View.Details
        LvwRecipients.LabelEdit = False
        LvwRecipients.HideSelection = False
        LvwRecipients.FullRowSelect = True
        LvwRecipients.MultiSelect = True
        LvwRecipients.SmallImageList = ImageList1

        ' These six columns line up with the cn text plus the five subitems that FindRecipients
        ' adds in the same order.
        LvwRecipients.Columns.Add("", "Name", 75)
        LvwRecipients.Columns.Add("", "Phone", 75)
        LvwRecipients.Columns.Add("", "Alias", 75)
        LvwRecipients.Columns.Add("", "Office", 75)
        LvwRecipients.Columns.Add("", "Job Title", 75)
        LvwRecipients.Columns.Add("", "Company", 75)

        If rtfCc Is Nothing Then
            CmdCC.Enabled = False
        Else
            CmdCC.Enabled = True
        End If
        If rtfBcc Is Nothing Then
            CmdBCC.Enabled = False
        Else
            CmdBCC.Enabled = True
        End If

    End Sub

    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim strFilter As String = String.Empty
        Dim strAddFilterString As String = ""

        FindNamesDlgBoxSetup()

        ' With Option Strict off, the combo item (an Object) is compared as a string. The Global
        ' Address List option unions four sets: users with a mailbox store, mail-enabled users
        ' without one, mail-enabled groups, and contacts. If no branch matches, strFilter stays
        ' empty.
        If CboFindNamesin.Items(CboFindNamesin.SelectedIndex) = "All Global Address List" Then
            strFilter = "(|" & _
                         "(&(objectCategory=person)(objectClass=user)(|(homeMDB=*)(msExchHomeServerName=*)))" & _
                         "(&(mailnickname=*)(|(&(objectCategory=person)(objectClass=user)(!(homeMDB=*))(!(msExchHomeServerName=*)))))" & _
                         "(&(mailnickname=*)(|(&(objectCategory=group)(!(homeMDB=*))(!(msExchHomeServerName=*)))))" & _
                         "(&(objectCategory=person)(objectClass=contact))" & _
                         ")"
        ElseIf CboFindNamesin.Items(CboFindNamesin.SelectedIndex) = "All Users" Then
            strFilter = "(|" & _
                         "(&(objectCategory=person)(objectClass=user)(|(homeMDB=*)(msExchHomeServerName=*)))" & _
                         "(&(mailnickname=*)(|(&(objectCategory=person)(objectClass=user)(!(homeMDB=*))(!(msExchHomeServerName=*)))))" & _
                         ")"
        ElseIf CboFindNamesin.Items(CboFindNamesin.SelectedIndex) = "All Groups" Then
            strFilter = "(&(mailnickname=*)(|(&(objectCategory=group)(!(homeMDB=*))(!(msExchHomeServerName=*)))))"
        ElseIf CboFindNamesin.Items(CboFindNamesin.SelectedIndex) = "All Contacts" Then
            strFilter = "(&(objectCategory=person)(objectClass=contact))"
        End If

        ' An empty result means no search fields were filled in, or the builder failed; the base
        ' filter is then used alone.
        strAddFilterString = GetAdditionalFilterString()

        If Not String.IsNullOrEmpty(strAddFilterString) Then
            ' The extra clauses are plain concatenations, so this wrapping ANDs them together. For
            ' example, All Contacts plus last name Lee gives
            ' "(&(&(objectCategory=person)(objectClass=contact))(sn=Lee*))".
            strFilter = "(&" & strFilter & strAddFilterString & ")"
        End If

        FindRecipients(strFilter)

        ' Preselecting the first row lets To/Cc/Bcc/Properties act straight away without a click.
        If LvwRecipients.Items.Count > 0 Then
            LvwRecipients.Items(0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Replaces the LDAP filter specials backslash, parentheses and NUL with their \hex forms, one
    ''' character at a time. For example, "a(b" becomes "a\28b". An asterisk is passed through
    ''' unchanged, so one the user types works as a wildcard inside the value.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In value
            Select Case ch
                Case "\"c
                    sb.Append("\5c")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                Case ChrW(0)
                    sb.Append("\00")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Each box that isn't empty adds a "starts with" clause on one attribute, in the order shown.
    ''' The value is trimmed and escaped, and a trailing * is appended. For example, display name
    ''' "Jo" and city "Oslo" give "(displayname=Jo*)(l=Oslo*)".
    ''' </summary>
    Private Function GetAdditionalFilterString() As String
        Dim strFilterString As String = ""

        Try
            If Not String.IsNullOrEmpty(TxtDisplayName.Text) Then
                strFilterString += "(displayname=" & EscapeLdapFilterValue(Trim(TxtDisplayName.Text)) & "*)"
            End If
            If Not String.IsNullOrEmpty(TxtLastName.Text) Then
                strFilterString += "(sn=" & EscapeLdapFilterValue(Trim(TxtLastName.Text)) & "*)"
            End If
            If Not String.IsNullOrEmpty(TxtTitle.Text) Then
                strFilterString += "(title=" & EscapeLdapFilterValue(Trim(TxtTitle.Text)) & "*)"
            End If
            If Not String.IsNullOrEmpty(TxtCompany.Text) Then
                strFilterString += "(company=" & EscapeLdapFilterValue(Trim(TxtCompany.Text)) & "*)"
            End If
            If Not String.IsNullOrEmpty(TxtOffice.Text) Then
                strFilterString += "(physicalDeliveryOfficeName=" & EscapeLdapFilterValue(Trim(TxtOffice.Text)) & "*)"
            End If
            If Not String.IsNullOrEmpty(TxtFirstName.Text) Then
                strFilterString += "(givenname=" & EscapeLdapFilterValue(Trim(TxtFirstName.Text)) & "*)"
            End If
            If Not String.IsNullOrEmpty(TxtAlias.Text) Then
                strFilterString += "(mailNickName=" & EscapeLdapFilterValue(Trim(TxtAlias.Text)) & "*)"
            End If
            If Not String.IsNullOrEmpty(TxtDepartment.Text) Then
                strFilterString += "(department=" & EscapeLdapFilterValue(Trim(TxtDepartment.Text)) & "*)"
            End If
            If Not String.IsNullOrEmpty(TxtCity.Text) Then
                strFilterString += "(l=" & EscapeLdapFilterValue(Trim(TxtCity.Text)) & "*)"
            End If

        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err().Number, ex.Message, "FindNameDialog", "GetAdditionalFilterString")
            Windows.Forms.MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - GAFS", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)

            Return ""
        End Try

        Return strFilterString
    End Function

    ''' <summary>
    ''' Binds to the directory root that GetDefaultNamingContext returns and searches the whole
    ''' subtree with the given filter. The seven requested attributes are the only ones read back
    ''' into the rows.
    ''' </summary>
    Private Sub FindRecipients(ByVal ServerFilter As String)
        Dim DESearcher As DirectorySearcher = Nothing
        Dim DEPath As DirectoryEntry = Nothing
        Dim sr As SearchResultCollection = Nothing
        Dim srResult As SearchResult
        Dim lvRecipientList As ListViewItem
        Dim strImageKey As String
        Dim strADResultPath As String = String.Empty
        Dim strLDAPProtocol As String = String.Empty
        Dim isADMode As Boolean = False

        Try

            strADResultPath = LicenseUtilities.GetDefaultNamingContext("")

            If LicenseUtilities.TryOpenDirectoryEntry(strADResultPath, String.Empty, String.Empty, AuthenticationTypes.Secure, DEPath) Then

                If LicenseUtilities.TryCreateDirectorySearcher(DEPath, SearchScope.Subtree, _
                                        New String() {"cn", "mail", "telephoneNumber", "mailNickName", "physicalDeliveryOfficeName", "title", "company"}, _
                                        ServerFilter, DESearcher) Then
                    ' FindAll runs the query here; the collection is disposed in Finally.
                    sr = DESearcher.FindAll

                    If sr.Count > 0 Then
                        LblNoentries.Visible = False

                        ' Each result is bound to its directory entry only to read the schema
                        ' class name, and that entry is disposed at once. The class name picks the
                        ' image key: user, group, or contact for anything else. The ImageList must
                        ' hold those keys.
                        For i As Integer = 0 To sr.Count - 1
                            srResult = sr.Item(i)
                            Dim strClassName As String
                            Using deResult As DirectoryEntry = srResult.GetDirectoryEntry
                                strClassName = deResult.SchemaClassName.ToLower
                            End Using
                            If strClassName = "user" Then
                                strImageKey = "user"
                            ElseIf strClassName = "group" Then
                                strImageKey = "group"
                            Else
                                strImageKey = "contact"
                            End If

                            ' The mail value becomes the item key (read later as Name) and cn
                            ' becomes the visible text (read later as Text), which is what the
                            ' To/Cc/Bcc buttons copy.
                            lvRecipientList = LvwRecipients.Items.Add(srResult.Properties("mail")(0).ToString, srResult.Properties("cn")(0).ToString, strImageKey)

                            ' Each optional attribute adds either its first value or an empty
                            ' string, so every row keeps five subitems and stays aligned with the
                            ' column headers.
                            If srResult.Properties.Contains("telephoneNumber") Then
                                lvRecipientList.SubItems.Add(srResult.Properties("telephoneNumber")(0).ToString)
                            Else
                                lvRecipientList.SubItems.Add("")
                            End If

                            If srResult.Properties.Contains("mailNickName") Then
                                lvRecipientList.SubItems.Add(srResult.Properties("mailNickName")(0).ToString)
                            Else
                                lvRecipientList.SubItems.Add("")
                            End If

                            If srResult.Properties.Contains("physicalDeliveryOfficeName") Then
                                lvRecipientList.SubItems.Add(srResult.Properties("physicalDeliveryOfficeName")(0).ToString)
                            Else
                                lvRecipientList.SubItems.Add("")
                            End If

                            If srResult.Properties.Contains("title") Then
                                lvRecipientList.SubItems.Add(srResult.Properties("title")(0).ToString)
                            Else
                                lvRecipientList.SubItems.Add("")
                            End If

                            If srResult.Properties.Contains("company") Then
                                lvRecipientList.SubItems.Add(srResult.Properties("company")(0).ToString)
                            Else
                                lvRecipientList.SubItems.Add("")
                            End If

                            srResult = Nothing
                        Next
                    ElseIf sr.Count = 0 Then
                        ' The label is shown only when the query returned nothing;
                        ' FindRecipientsSetup hid it before the search.
                        LblNoentries.Visible = True
                    End If

                End If
                If DESearcher IsNot Nothing Then DESearcher.Dispose()
            End If

            If DEPath IsNot Nothing Then DEPath.Close()
        Catch ex As Exception
            ' An error part way through the loop leaves the rows added so far in the list.
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err().Number, ex.Message, "FindNameDialog", "FindRecipients")
            Windows.Forms.MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - FR", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)

        Finally
            ' This releases the results, searcher and entry even when the Try stops early, then drops the references.
            If sr IsNot Nothing Then sr.Dispose()
            If DESearcher IsNot Nothing Then DESearcher.Dispose()
            If DEPath IsNot Nothing Then DEPath.Close()
            DESearcher = Nothing
            DEPath = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Appends one recipient. It adds a "; " separator if the box already holds text, inserts the
    ''' name underlined at the end, then moves the caret to the end and sets a regular font so later
    ''' typing isn't underlined. For example, a box holding "Ann" becomes "Ann; Bob" with only "Bob"
    ''' underlined.
    ''' </summary>
    Private Sub AddtoRTB(ByVal Str As String, ByRef rtb As RichTextBox)

        If rtb.Text.Length > 0 Then
            rtb.AppendText("; ")
        End If

        Dim fnt As Font = New Font(System.Windows.Forms.Control.DefaultFont, FontStyle.Underline)
        rtb.SelectionStart = rtb.Text.Length
        rtb.SelectionColor = SystemColors.WindowText
        rtb.SelectionFont = fnt

        rtb.SelectedText = Str
        ' The box has already taken the font for the inserted run, so the local Font is disposed
        ' right away.
        fnt.Dispose()

        fnt = New Font(System.Windows.Forms.Control.DefaultFont, FontStyle.Regular)
        rtb.SelectionStart = rtb.Text.Length
        rtb.SelectionFont = fnt
        fnt.Dispose()
    End Sub

    ''' <summary>
    ''' Even with MultiSelect on, only the first selected row is added.
    ''' </summary>
    Private Sub CmdTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdTo.Click
        If LvwRecipients.SelectedItems.Count > 0 Then
            AddtoRTB(LvwRecipients.SelectedItems(0).Text, rtfTo)
        End If
    End Sub

    Private Sub CmdCC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCC.Click
        If LvwRecipients.SelectedItems.Count > 0 Then
            AddtoRTB(LvwRecipients.SelectedItems(0).Text, rtfCc)
        End If
    End Sub

    Private Sub CmdBCC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBCC.Click
        If LvwRecipients.SelectedItems.Count > 0 Then
            AddtoRTB(LvwRecipients.SelectedItems(0).Text, rtfBcc)
        End If
    End Sub

    ''' <summary>
    ''' Opens the contact details modally for the first selected row, passing its visible name and
    ''' its key (the mail value), then disposes the dialog once it closes.
    ''' </summary>
    Private Sub CmdProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdProperties.Click
        Try
            If LvwRecipients.SelectedItems.Count > 0 Then
                Dim objProp As ContactPropertiesDialog = New ContactPropertiesDialog
                objProp.SearchName = LvwRecipients.SelectedItems(0).Text
                objProp.SearchEmail = LvwRecipients.SelectedItems(0).Name
                objProp.ShowDialog()
                objProp.Dispose()
                objProp = Nothing
            End If
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err().Number, ex.Message, "FindNamesDialog", "cmdProperties_Click")
            Windows.Forms.MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - PB", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Re-asserts the first selected row on key and mouse down, so a row stays selected while the
    ''' user moves around.
    ''' </summary>
    Private Sub LvwRecipients_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LvwRecipients.KeyDown
        If LvwRecipients.SelectedItems.Count > 0 Then
            LvwRecipients.SelectedItems(0).Selected = True
        End If
    End Sub

    Private Sub LvwRecipients_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LvwRecipients.MouseDown
        If LvwRecipients.SelectedItems.Count > 0 Then
            LvwRecipients.SelectedItems(0).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' On mouse up, the item under focus is selected, so clicking empty space after a click still
    ''' leaves a row for the buttons to act on.
    ''' </summary>
    Private Sub LvwRecipients_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LvwRecipients.MouseUp
        If LvwRecipients.FocusedItem IsNot Nothing Then
            LvwRecipients.FocusedItem.Selected = True
        End If
    End Sub
End Class
End Namespace
