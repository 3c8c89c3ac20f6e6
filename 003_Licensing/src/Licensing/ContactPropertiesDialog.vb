' A Windows Forms dialog that, the first time it is activated, searches the directory for person
' and group entries and copies their attributes into its text boxes. Callers set SearchName and
' SearchEmail before showing it. When both are non-empty, the broad filter is ANDed with exact cn
' and mail matches built from the escaped values; otherwise the broad filter alone is used. The
' search root and searcher come from LicenseUtilities helpers. OK and Cancel close the dialog with
' the matching DialogResult.
Imports System.Windows.Forms
Imports System.DirectoryServices

Namespace Licensing
Friend Class ContactPropertiesDialog
    ''' <summary>
    ''' Set only through the write-only properties; the narrowed filter is used only when this and
    ''' mSearchEmail are both non-empty.
    ''' </summary>
    Private mSearchName As String
    Private mSearchEmail As String
    ''' <summary>
    ''' Activated fires every time the form regains focus, so this flag limits the directory search
    ''' to the first activation.
    ''' </summary>
    Private mLoaded As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Public WriteOnly Property SearchName() As String
        Set(ByVal value As String)
            mSearchName = value
        End Set
    End Property

    Public WriteOnly Property SearchEmail() As String
        Set(ByVal value As String)
            mSearchEmail = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' Setting DialogResult before Close lets the ShowDialog caller read which button ended the
        ' dialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelActionButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub Form_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Errors are not raised here: each failing statement is skipped. A result lacking an
        ' attribute therefore leaves that variable at the previous result's value, or Nothing on
        ' the first result, and the text box receives that.
        On Error Resume Next

        ' The window title shows the searched name, which is empty when none was set.
        Me.Text = mSearchName

        ' Declare variables
        Dim sLogonName As String
        Dim sLastName As String
        Dim sFirstName As String
        Dim sInitials As String
        Dim sDisplayName As String
        Dim sDepartment As String
        Dim sCompany As String
        Dim sTitle As String
        Dim sEmail As String
        Dim sAlias As String
        Dim sMobile As String
        Dim sWWWHomepage As String

        ' The path is the default naming context from LicenseUtilities, opened with Secure
        ' authentication and empty credentials, so the current user's identity is used.
        Dim strPath As String = String.Empty
        Dim strFilter As String = String.Empty

        ' Disposed or closed only inside the Activated handler; the results collection is released
        ' before the searcher, and the searcher before the entry.
        Dim objDE As DirectoryEntry = Nothing
        Dim objSearcher As DirectorySearcher = Nothing
        Dim objSrchResult As SearchResult
        ' The searcher scans the whole subtree and loads only the twelve attributes that are later
        ' read from each result.
        Dim objSrchResultCol As SearchResultCollection

        ' Check if we need to build filter
        If Not mLoaded Then

            ' Set flag variable
            mLoaded = True

            ' Check  if we got UID from the main window frm
            If (Not String.IsNullOrEmpty(mSearchName) And Not String.IsNullOrEmpty(mSearchEmail)) Then

                ' Build UID filter
                strFilter = "(&(|(&(objectCategory=person)(objectClass=user)(|(homeMDB=*)(msExchHomeServerName=*)))(&(mailnickname=*)(|(&(objectCategory=person)(objectClass=user)(!(homeMDB=*))(!(msExchHomeServerName=*)))))(&(mailnickname=*)(|(&(objectCategory=group)(!(homeMDB=*))(!(msExchHomeServerName=*))))))(cn=" & EscapeFilterValue(mSearchName) & ")(mail=" & EscapeFilterValue(mSearchEmail) & "))"

            Else

                ' Build default filter
                strFilter = "(|(&(objectCategory=person)(objectClass=user)(|(homeMDB=*)(msExchHomeServerName=*)))(&(mailnickname=*)(|(&(objectCategory=person)(objectClass=user)(!(homeMDB=*))(!(msExchHomeServerName=*)))))(&(mailnickname=*)(|(&(objectCategory=group)(!(homeMDB=*))(!(msExchHomeServerName=*))))))"

            End If

            ' Set DS Path
            strPath = LicenseUtilities.GetDefaultNamingContext("")

            ' Get DirectoryEntry object
            If (LicenseUtilities.TryOpenDirectoryEntry(strPath, String.Empty, String.Empty, AuthenticationTypes.Secure, objDE)) Then

                ' Get and configure DirectorySearcher object
                If (LicenseUtilities.TryCreateDirectorySearcher(objDE, SearchScope.Subtree, New String() {"cn", "mailNickName", "givenName", "initials", "sn", _
                                    "displayName", "mail", "mobile", "company", "title", "department", "wWWHomePage"}, strFilter, objSearcher)) Then

                    ' Do the search
                    objSrchResultCol = objSearcher.FindAll()

                    ' Loop all results of the search
                    If objSrchResultCol.Count > 0 Then

                        ' Each result overwrites the same text boxes, so when several entries
                        ' match, the dialog ends up showing the last one returned.
                        For Each objSrchResult In objSrchResultCol

                            ' Get all retrived attributes
                            sFirstName = objSrchResult.Properties("givenName")(0).ToString
                            ' Properties(name)(0) takes the first value of a possibly multi-valued
                            ' attribute; an absent attribute throws and is skipped by Resume Next.
                            sInitials = objSrchResult.Properties("initials")(0).ToString
                            sLastName = objSrchResult.Properties("sn")(0).ToString
                            sDisplayName = objSrchResult.Properties("displayName")(0).ToString
                            sDepartment = objSrchResult.Properties("department")(0).ToString
                            sCompany = objSrchResult.Properties("company")(0).ToString
                            sTitle = objSrchResult.Properties("title")(0).ToString
                            sLogonName = objSrchResult.Properties("mailNickName")(0).ToString
                            sEmail = objSrchResult.Properties("mail")(0).ToString
                            sMobile = objSrchResult.Properties("mobile")(0).ToString
                            sWWWHomepage = objSrchResult.Properties("wWWHomePage")(0).ToString

                            ' Set controls
                            FirstNameTextBox.Text = sFirstName 'firstname
                            InitialsTextBox.Text = sInitials 'initials
                            LastNameTextBox.Text = sLastName 'lastname
                            DisplayNameTextBox.Text = sDisplayName 'displayname
                            TitleTextBox.Text = sTitle 'title
                            CompanyTextBox.Text = sCompany 'company
                            DepartmentTextBox.Text = sDepartment 'department
                            EmailTextBox.Text = sEmail 'email
                            AliasTextBox.Text = sLogonName 'alias
                            ' The telephone box is filled from the mobile attribute, not from a
                            ' desk phone number.
                            TelephoneTextBox.Text = sMobile 'mobile number
                            WebpageTextBox.Text = sWWWHomepage 'webpage

                        Next

                    End If

                    ' Release object
                    objSrchResultCol.Dispose()

                End If

                ' Release object
                objSearcher.Dispose()

            End If

            ' Release object
            objDE.Close()

        End If

    End Sub

    ' Escapes the characters that have a meaning in an LDAP search filter
    Private Shared Function EscapeFilterValue(ByVal value As String) As String
        ' Backslash is replaced first so the backslashes added by the later replacements are not
        ' escaped again. For example, "a(b)*" becomes "a(b)\2a", then "a\28b)\2a", and finally
        ' "a\28b\29\2a".
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

End Class
End Namespace
