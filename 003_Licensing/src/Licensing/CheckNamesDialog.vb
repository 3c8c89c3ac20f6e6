' Lets the user resolve a recipient name that a directory search matched several times or not at
' all. The caller sets SearchName and SearchResults before showing the dialog. Load writes the
' "found more than one" caption, and the first Activated fills the tree from the results. OK, or a
' double-click on a node, then records either a delete request or the chosen entry's cn in
' SelectedRecipient for the caller to read after the dialog closes.
Imports System.DirectoryServices
Imports System.Windows.Forms

Namespace Licensing
Friend Class CheckNamesDialog

    Inherits System.Windows.Forms.Form

    Private mSelectedRecipient As String
    Private mDeleteRequested As Boolean = False
    Private mInitialized As Boolean
    ''' <summary>
    ''' Must be set before the form is first activated, because Activated reads Count without a null
    ''' check.
    ''' </summary>
    Private mSearchResults As SearchResultCollection
    Private mSearchName As String
    Private mFormName As String = "CheckNamesDialog"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub

    Public WriteOnly Property SearchName() As String
        Set(ByVal Value As String)

            mSearchName = Value

        End Set
    End Property

    Public Property SelectedRecipient() As String
        Get
            Return mSelectedRecipient
        End Get
        Set(ByVal Value As String)
            mSelectedRecipient = Value
        End Set
    End Property

    Public Property DeleteRequested() As Boolean
        Get
            Return mDeleteRequested
        End Get
        Set(ByVal Value As Boolean)
            mDeleteRequested = Value
        End Set
    End Property

    Public WriteOnly Property SearchResults() As SearchResultCollection
        Set(ByVal Value As SearchResultCollection)

            mSearchResults = Value

        End Set
    End Property

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub CheckNamesDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Activated fires every time the window regains focus, so this flag stops the tree from
        ' being filled again with duplicate nodes. Load resets it to False.
        If mInitialized Then Exit Sub

        mInitialized = True

        ' Exactly one result matches neither branch, so the tree stays empty and the Load caption
        ' is kept.
        If mSearchResults.Count > 1 Then

            ' multiple results found

            Dim oResult As SearchResult = Nothing

            For Each oResult In mSearchResults

                ' Each result must carry at least one "cn" value and one "mail" value, or the (0)
                ' index throws. A cn of X and mail of Y display as "X[Y]".
                Dim sDisplay As String = oResult.Properties("cn")(0).ToString() + "[" + oResult.Properties("mail")(0).ToString() + "]"
                Dim sImageKey As String

                Dim sClassName As String
                ' The entry is only needed for its schema class name, so it is disposed straight
                ' after reading it.
                Using oEntry As DirectoryEntry = oResult.GetDirectoryEntry()
                    sClassName = oEntry.SchemaClassName.ToLower()
                End Using
                ' These image keys must exist in IconList, which Load assigns to the tree.
                If sClassName = "user" Then
                    sImageKey = "User"
                ElseIf sClassName = "group" Then
                    sImageKey = "Group"
                Else
                    sImageKey = "Contact"
                End If

                ' The node key is the cn, which OK returns as SelectedRecipient. The mail address
                ' rides in Tag for the Properties dialog.
                Dim oNode As TreeNode = RecipientTree.Nodes.Add(oResult.Properties("cn")(0).ToString(), sDisplay, sImageKey, sImageKey)
                oNode.Tag = oResult.Properties("mail")(0).ToString()

            Next

            Me.ChangeToOption.Checked = True

        ElseIf mSearchResults.Count = 0 Then

            ' no results found

            ShowNoSuggestions()

        End If

    End Sub

    Private Sub ShowNoSuggestions()

        Me.RecipientTree.Nodes.Clear()
        Me.RecipientTree.Nodes.Add("(No suggestions)")
        Me.DeleteOption.Checked = True
        Me.RecipientTree.Enabled = False
        Me.PropertiesButton.Enabled = False

        ' Replaces the "found more than one" caption that Load set earlier, since Load runs before
        ' Activated.
        Me.DescriptionLabel.Text = LicenseUtilities.ProductName + " does not recognize """ + mSearchName + """"

    End Sub

    Private Sub CheckNamesDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.mInitialized = False

        ' use icon list

        Me.RecipientTree.ImageList = Me.IconList

        ' set caption

        Me.DescriptionLabel.Text = LicenseUtilities.ProductName + " found more than one """ + mSearchName + """"

    End Sub

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click

        Try

            If Me.DeleteOption.Checked Then

                Me.mDeleteRequested = True        ' delete
                Me.mSelectedRecipient = String.Empty

            Else

                Me.mDeleteRequested = False       ' change
                ' Without a selected node, changing still closes with OK but leaves
                ' SelectedRecipient empty, as a delete does. The caller must check DeleteRequested
                ' to tell the two apart.
                If Me.RecipientTree.Nodes.Count > 0 And Not Me.RecipientTree.SelectedNode Is Nothing Then
                    Me.mSelectedRecipient = Me.RecipientTree.SelectedNode.Name
                Else
                    Me.mSelectedRecipient = String.Empty
                End If

            End If

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception

            MessageBox.Show(ex.Message, LicenseUtilities.ProductName + " - CND", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub

    Private Sub PropertiesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropertiesButton.Click

        Try

            If Not Me.RecipientTree.SelectedNode Is Nothing Then

                Dim oForm = New ContactPropertiesDialog()

                oForm.SearchName = Me.RecipientTree.SelectedNode.Name
                ' Tag holds the mail string stored when the node was created. The placeholder node
                ' from ShowNoSuggestions has no Tag, but the Properties button is disabled in that
                ' case.
                oForm.SearchEmail = CStr(Me.RecipientTree.SelectedNode.Tag)
                oForm.ShowDialog()
                oForm.Dispose()
                oForm = Nothing

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, LicenseUtilities.ProductName + " - PBC", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub

    Private Sub RecipientTree_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles RecipientTree.NodeMouseDoubleClick

        ' A double-click on a node takes the same path as pressing OK, using whichever option
        ' button is currently checked.
        OkButton_Click(OkButton, New System.EventArgs)

    End Sub
End Class
End Namespace
