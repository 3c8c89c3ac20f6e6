' Lets the user pick directory objects of one object class, listing each object's name and
' distinguished name, and returns the chosen rows as EndpointInfo items through
' SelectedRecipients. On first activation it lists every object of the class; Find Now narrows the
' list with a cn prefix filter. Each search runs DirectoryScanner.Search on a new thread. The
' scanner's ResultFound and SearchCompleted handlers use Invoke to reach the UI thread, where
' results are buffered and added in batches of 300. StopSearch only raises the scanner's
' StopRequested flag, and it is called before each new search and whenever the dialog closes.
Imports System.DirectoryServices
Imports System.Threading
Imports System.Collections.ObjectModel

Namespace Licensing
''' <summary>
''' RecipientPickerDialog class
''' </summary>
Partial Friend Class RecipientPickerDialog

    ''' <summary>
    ''' WithEvents binds ResultFound to bkgSearch_ObjectFound and SearchCompleted to
    ''' EnumerationComplete. The same scanner instance is reused for every search, so its settings
    ''' and flag persist between runs.
    ''' </summary>
    Private WithEvents bkgSearch As New DirectoryScanner

    ''' <summary>
    ''' Backing field for SelectedRecipients. OkButton_Click replaces it with a new collection.
    ''' </summary>
    Private ReceipientsCollection As Collection(Of EndpointInfo)
    Private RecipientGalName As String
    ''' <summary>
    ''' Set on the first Activated event so the initial enumeration runs once, not on every refocus.
    ''' </summary>
    Private StartUpInit As Boolean
    Private ADServerName As String
    Private RDN As String
    Private ReceipientObjectClassName As String
    Private ADUsername As String
    Private ADUserPassword As String
    Private SearchQuery As String
    Private SearchScope As String
    Private SearchFilter As String
    Private SearchAttributes As String
    Private SearchOU As String

    ''' <summary>
    ''' Delegate to add Listview items on the basis of search result
    ''' </summary>
    Private Delegate Sub AddItemHandler(ByVal ObjectName As String, ByVal ObjectPath As String)

    ''' <summary>
    ''' Delegate to insert listview items at Invoke method call
    ''' </summary>
    Private Delegate Sub RefreshHandler()

    ''' <summary>
    ''' Collection of selected recipients
    ''' </summary>
    Public Property SelectedRecipients() As Collection(Of EndpointInfo)
        Get
            Return Me.ReceipientsCollection
        End Get
        Set(ByVal Value As Collection(Of EndpointInfo))
            Me.ReceipientsCollection = Value
        End Set
    End Property

    ''' <summary>
    ''' Buffer of list view items not yet shown. Nothing means empty. It is only touched on the UI
    ''' thread, through Invoke or the Stop button.
    ''' </summary>
    Dim lvItem As ListViewItem()
    ''' <summary>
    ''' Holds the thread of the latest search. It is replaced on each search and never joined; older
    ''' runs are only signalled through StopRequested.
    ''' </summary>
    Dim SearchTRD As Thread

    ''' <summary>
    ''' Stores the connection settings only; the search option fields stay Nothing.
    ''' </summary>
    Public Sub New(ByVal strADServerName As String, ByVal strRDN As String, ByVal strReceipientObjectClassName As String, ByVal strADUsername As String, ByVal strADUserPassword As String, ByVal lLimit As Long)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.ADServerName = strADServerName
        Me.RDN = strRDN
        Me.ReceipientObjectClassName = strReceipientObjectClassName
        Me.ADUsername = strADUsername
        Me.ADUserPassword = strADUserPassword
    End Sub

    ''' <summary>
    ''' Stores the connection settings plus the search options; strAttributes and strSearchOU
    ''' default to Nothing.
    ''' </summary>
    Public Sub New(ByVal strADServerName As String, ByVal strRDN As String, ByVal strReceipientObjectClassName As String, ByVal strADUsername As String, ByVal strADUserPassword As String, _
                   ByVal strSearchQuery As String, ByVal strSearchScope As String, ByVal strSearchFilter As String, ByVal lSizeLimit As Long, Optional ByVal strAttributes As String = Nothing, Optional ByVal strSearchOU As String = Nothing)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.ADServerName = strADServerName
        Me.RDN = strRDN
        Me.ReceipientObjectClassName = strReceipientObjectClassName
        Me.ADUsername = strADUsername
        Me.ADUserPassword = strADUserPassword
        Me.SearchQuery = strSearchQuery
        Me.SearchScope = strSearchScope
        Me.SearchFilter = strSearchFilter
        Me.SearchAttributes = strAttributes
        Me.SearchOU = strSearchOU
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        If (Me.RecipientsListView.SelectedItems.Count > 0) Then
            ' Add items to member collection of recipients
            Dim objItem As ListViewItem
            Dim ReceipientItem As EndpointInfo
            ' Any collection the caller assigned through SelectedRecipients is discarded; only the
            ' rows selected now are returned.
            Me.ReceipientsCollection = Nothing
            Me.ReceipientsCollection = New Collection(Of EndpointInfo)
            For Each objItem In Me.RecipientsListView.SelectedItems
                ReceipientItem = New EndpointInfo
                ' Host takes the Name column and Label takes column 1, which holds the
                ' distinguished name from AddListViewItemsAsync.
                ReceipientItem.Host = objItem.Text
                ReceipientItem.Label = objItem.SubItems(1).Text

                Me.ReceipientsCollection.Add(ReceipientItem)

                ReceipientItem = Nothing
            Next
            Me.DialogResult = Windows.Forms.DialogResult.OK
            ' Raises the stop flag before closing so the background search can end; FormClosing
            ' raises it again.
            Call Me.StopSearch()
            Me.Close()
        Else
            ' Normally unreachable through the button, since SelectedIndexChanged disables OK when
            ' nothing is selected.
            MessageBox.Show("Select atleast one object to proceed", "Recipient Picker", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Call Me.StopSearch()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Activated follows Load, so the columns already exist when the first enumeration starts.
    ''' </summary>
    Private Sub RecipientPickerDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If (Me.StartUpInit = False) Then
            Me.StartUpInit = True
            Me.ProgressBar.Visible = True
            Call Me.EnumerateRecipients(String.Empty)
        End If
    End Sub

    Private Sub InitRecipientListview()
        With Me.RecipientsListView
            .Items.Clear()
            .Columns.Clear()

            .View = View.Details
            .LabelEdit = False
            .HideSelection = False
            .FullRowSelect = True
            .MultiSelect = True
            .SmallImageList = Me.ReportImages

            ' Column 0 holds the object name and column 1 the distinguished name, even though its
            ' header reads Organizational Unit.
            .Columns.Add("", "Name", 150)
            .Columns.Add("", "Organizational Unit", 200)
        End With
    End Sub

    ''' <summary>
    ''' Enumerate recipient objects
    ''' </summary>
    Private Sub EnumerateRecipients(ByVal bSearchCriteria As String)
        Dim RecipientSpecifier As String = String.Empty
        Dim LDAPExpression As String = String.Empty
        Dim ADPath As String = String.Empty
        Dim GALDN As String = String.Empty
        Dim AttributeCollection As String = String.Empty
        Dim objExtEnts As DirectoryEntry = Nothing

        Try
            If String.IsNullOrEmpty(ReceipientObjectClassName) Then
                MessageBox.Show("ReceipientObjectClassName can not be Empty", LicenseUtilities.ProductName & " - ER", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Base LDAP filter for the configured object class.
            RecipientSpecifier = LicenseUtilities.GetLdapFilter(ReceipientObjectClassName)

            If (String.IsNullOrEmpty(bSearchCriteria)) = False Then
                ' Inserts the criterion before the filter's last character, assumed to be its
                ' closing parenthesis. For example, "(&(objectClass=user))" with "(cn=jo*)"
                ' becomes "(&(objectClass=user)(cn=jo*))".
                RecipientSpecifier = RecipientSpecifier.Insert(RecipientSpecifier.Length - 1, bSearchCriteria)
            End If

            If Not String.IsNullOrEmpty(RecipientSpecifier) Then
                ' Binds to rootDSE to read defaultNamingContext, the root DN that becomes the
                ' search root.
                LDAPExpression = "LDAP://" & ADServerName & "/rootDSE"

                ' If the bind fails, the method ends with no message and the UI unchanged.
                If (LicenseUtilities.TryOpenDirectoryEntry(LDAPExpression, ADUsername, ADUserPassword, AuthenticationTypes.Secure, objExtEnts) = True) Then
                    ' A missing attribute throws here and is reported by the Catch block.
                    GALDN = objExtEnts.Properties("defaultNamingContext").Item(0).ToString

                    If Not String.IsNullOrEmpty(GALDN) Then
                        ADPath = "LDAP://" & ADServerName & "/" & GALDN
                    Else
                        Exit Sub
                    End If

                    objExtEnts.Close()
                    objExtEnts = Nothing

                    With Me.bkgSearch
                        .SearchRoot = ADPath
                        .Filter = RecipientSpecifier

                        ' Credentials are set only when a username is given. Otherwise
                        ' UseCredentials keeps whatever value the scanner already had.
                        If (Not (String.IsNullOrEmpty(ADUsername))) Then
                            .Username = ADUsername
                            .Password = ADUserPassword
                            .UseCredentials = True
                        End If

                        Me.RecipientsListView.Items.Clear()
                        Me.SelectedObjectLabel.Text = String.Empty

                        ' Paged search at 1000 entries per page. The loaded properties cover what
                        ' bkgSearch_ObjectFound reads: cn, name and distinguishedName.
                        .PageSize = 1000
                        .PropertiesToLoad = New String() {"distinguishedName", "name", "cn", "ADsPath"}

                        ' Enable/Disable UI components
                        Call UIComponentEnable(False)

                        ' Call stop cancel search method
                        Call Me.StopSearch()
                        ' StopSearch has just raised the flag; it is cleared here so the new run
                        ' does not stop at once.
                        Me.bkgSearch.StopRequested = False
                        ' Running Search on its own thread keeps the dialog responsive; results
                        ' come back through the scanner's events.
                        SearchTRD = New Thread(AddressOf .Search)
                        SearchTRD.Start()
                    End With
                End If
            End If
        Catch ex As System.Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "RecipientPickerDialog", "EnumerateRecipients")
            MessageBox.Show(ex.Message, LicenseUtilities.ProductName & " - ER", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' False marks a search in progress. ClearButton's text then becomes Stop, and
    ''' ClearButton_Click branches on that text.
    ''' </summary>
    Private Sub UIComponentEnable(ByVal bEnableDisable As Boolean)
        Me.SearchTextBox.Enabled = bEnableDisable
        Me.FindNowButton.Enabled = bEnableDisable

        If bEnableDisable = False Then
            Me.ClearButton.Text = "Stop"
            Me.ProgressLabel.Text = "Enumerating..."
            Me.ProgressBar.Visible = True
        Else
            Me.ClearButton.Text = "Clear"
            Me.ProgressBar.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Skips results lacking cn or distinguishedName and falls back to name when cn is empty.
    ''' Invoke blocks the search thread until the UI thread has buffered the item.
    ''' </summary>
    Private Sub bkgSearch_ObjectFound(ByVal objResult As System.DirectoryServices.SearchResult) Handles bkgSearch.ResultFound
        Dim ListViewItem As New ListViewItem
        Dim ObjectCommonName As String = String.Empty
        Dim ObjectDistinguishedName As String = String.Empty

        If ((objResult.Properties.Contains("cn")) And (objResult.Properties.Contains("distinguishedName"))) Then
            If ((String.IsNullOrEmpty(objResult.Properties("cn")(0).ToString)) = False) Then
                ObjectCommonName = objResult.Properties("cn")(0).ToString
            Else
                ObjectCommonName = objResult.Properties("name")(0).ToString
            End If

            ObjectDistinguishedName = objResult.Properties("distinguishedName")(0).ToString

            Dim myDelegate As AddItemHandler
            myDelegate = New AddItemHandler(AddressOf AddListViewItemsAsync)
            Me.Invoke(myDelegate, New Object() {ObjectCommonName, ObjectDistinguishedName})
        End If
    End Sub

    ''' <summary>
    ''' Grows the buffer by one item per result. When the upper bound reaches 299 (300 items), the
    ''' whole batch is added in one AddRange and the buffer resets. For example, the 300th result
    ''' triggers the flush and the 301st starts a new one-element array.
    ''' </summary>
    Private Sub AddListViewItemsAsync(ByVal ObjectName As String, ByVal ObjectPath As String)
        Dim listviewItem As New ListViewItem

        If (lvItem Is Nothing) Then
            ReDim Preserve lvItem(0)
            listviewItem.Text = ObjectName
            listviewItem.ImageKey = Me.ReceipientObjectClassName
            listviewItem.SubItems.Add(ObjectPath)
            lvItem(lvItem.GetUpperBound(0)) = listviewItem
        Else
            ReDim Preserve lvItem(lvItem.GetUpperBound(0) + 1)
            listviewItem.Text = ObjectName
            listviewItem.ImageKey = Me.ReceipientObjectClassName
            listviewItem.SubItems.Add(ObjectPath)
            lvItem(lvItem.GetUpperBound(0)) = listviewItem
            If (lvItem.GetUpperBound(0) >= 299) Then
                ' Add items and reset array
                Me.RecipientsListView.Items.AddRange(lvItem)

                Me.ProgressLabel.Text = Me.RecipientsListView.Items.Count & " object(s) found."
                lvItem = Nothing
            End If
        End If
        listviewItem = Nothing
    End Sub

    ''' <summary>
    ''' Runs on the UI thread, from SearchCompleted through Invoke or directly from the Stop button.
    ''' It flushes any partial batch, then shows the no-data label or selects the first row.
    ''' </summary>
    Private Sub InsertListViewItems()
        Me.ProgressBar.Visible = False

        ' Add remaining items if any
        If lvItem Is Nothing = False Then
            Me.RecipientsListView.Items.AddRange(lvItem)

            Me.ProgressLabel.Text = Me.RecipientsListView.Items.Count & " object(s) found."
            lvItem = Nothing
        End If

        If (Me.RecipientsListView.Items.Count = 0) Then
            Me.NoDataLabel.Visible = True
            Me.NoDataLabel.BringToFront()
            Me.ProgressLabel.Text = String.Empty
        Else
            ' Selecting a row raises SelectedIndexChanged, which enables OK and updates the
            ' selection count.
            Me.RecipientsListView.Items(0).Selected = True
            Me.NoDataLabel.Visible = False
            Me.NoDataLabel.SendToBack()
        End If

        Call UIComponentEnable(True)
    End Sub

    Private Sub RecipientPickerDialog_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Call Me.StopSearch()
    End Sub

    Private Sub RecipientPickerDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Call Me.InitRecipientListview()
    End Sub

    Private Sub RecipientsListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RecipientsListView.SelectedIndexChanged
        Me.SelectedObjectLabel.Text = Me.RecipientsListView.SelectedItems.Count & " object(s) selected."
        Me.OkButton.Enabled = (Me.RecipientsListView.SelectedItems.Count > 0)
    End Sub

    ''' <summary>
    ''' SearchCompleted is handled here; Invoke moves the final flush onto the UI thread.
    ''' </summary>
    Private Sub EnumerationComplete() Handles bkgSearch.SearchCompleted
        Dim myDelegate As RefreshHandler
        myDelegate = New RefreshHandler(AddressOf Me.InsertListViewItems)
        Me.Invoke(myDelegate)
    End Sub

    Private Sub FindNowButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FindNowButton.Click
        Dim searchCriteria As String = String.Empty

        Call Me.StopSearch()
        Me.NoDataLabel.Visible = False

        ' Tests the untrimmed text. Whitespace-only input trims to empty and yields "(cn=*)",
        ' matching every object.
        If (String.IsNullOrEmpty(SearchTextBox.Text)) = False Then
            ' Prefix match on cn. Escaping leaves "*" alone, so a typed asterisk still acts as a
            ' wildcard; "a(b" becomes "(cn=a\28b*)".
            searchCriteria = "(cn=" & EscapeLdapFilterValue(SearchTextBox.Text.Trim) & "*)"
            Me.ProgressBar.Visible = True
        End If
        Call Me.EnumerateRecipients(searchCriteria)

    End Sub

    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        ' Backslash is replaced first so the escapes added afterwards are not escaped again. For
        ' example, "a\(" becomes "a\5c\28".
        Return value.Replace("\", "\5c").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

    Private Sub SearchTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SearchTextBox.KeyPress
        ' Enter runs the same path as the Find Now button.
        If (e.KeyChar = ChrW(Keys.Enter)) Then
            Me.FindNowButton_Click(Me.FindNowButton, New EventArgs)
        End If
    End Sub

    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        ' The button's text set by UIComponentEnable decides the mode. Stop keeps the results
        ' found so far and shows them.
        If (Me.ClearButton.Text.ToLower = "Stop".ToLower) Then
            Call Me.StopSearch()
            Call Me.InsertListViewItems()
            Call UIComponentEnable(True)
        Else
            ' Clearing the box and searching again with no criterion relists every object of the
            ' class.
            Me.SearchTextBox.Clear()
            Call Me.FindNowButton_Click(Me.FindNowButton, New EventArgs)
        End If
    End Sub

    Private Sub StopSearch()
        ' Only raises the flag for the scanner to read. Nothing here waits for the search thread
        ' to finish.
        bkgSearch.StopRequested = True
    End Sub

End Class
End Namespace
