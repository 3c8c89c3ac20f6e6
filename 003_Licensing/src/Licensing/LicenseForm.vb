' A dialog that shows either a sample license-key image or the text of a file. The caller sets
' DisplayMode before the form loads, and the Load handler picks the view from it. Load and file
' errors are logged through LicenseUtilities.WriteLog rather than shown to the user.
Namespace Licensing
Friend Class LicenseForm
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Read only during Load, so it must be set before the form is shown. Only the exact string
	''' "SHOW_SAMPLELICENSEKEY" selects the image; any other value, including Nothing, loads the
	''' text.
	''' </summary>
	Public DisplayMode As String

    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub LicenseForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim lHeight As Integer
        Dim lWidth As Integer
        Dim cGraph As Graphics
        cGraph = Me.CreateGraphics()
        Try
            cGraph = Me.CreateGraphics()

            LicenseBox.Visible = True
            SampleKeyImage.Visible = False

            If DisplayMode = "SHOW_SAMPLELICENSEKEY" Then
                Me.Text = "How to copy license key"
                ' The form size is derived from the screen DPI. At 96 DPI, 23050/96 rounds to a
                ' height of 240 and 39100/96 to a width of 407.
                lHeight = 23050 / cGraph.DpiY
                lWidth = 39100 / cGraph.DpiX
                Me.Height = lHeight
                Me.Width = lWidth
                LicenseBox.Visible = False
                SampleKeyImage.Visible = True
                SampleKeyImage.Left = LicenseBox.Left
                ' The image takes over the text box's position and fills the client area, less 5
                ' pixels.
                lWidth = Me.ClientRectangle.Width - 5
                SampleKeyImage.Width = lWidth
                SampleKeyImage.Top = LicenseBox.Top
                lHeight = Me.ClientRectangle.Height - 5
                SampleKeyImage.Height = lHeight
            Else
                ' Load License Agreement
                Call LoadLicenseFile(LicenseUtilities.LicenseKey)
            End If
        Catch ex As Exception
            Call LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "fLicense", "frmLicense_Load")
            cGraph = Nothing
            lWidth = 0
            lHeight = 0
        End Try

    End Sub

    Public Sub LoadLicenseFile(ByVal psFilePath As String)

        Dim sText As String

        Try
            LicenseBox.ReadOnly = False
            LicenseBox.Text = ""

            ' A missing file leaves the box empty and editable.
            If (Not System.IO.File.Exists(psFilePath)) Then Exit Sub

            Dim oFile As IO.FileStream = System.IO.File.OpenRead(psFilePath)

            Dim oReader As New IO.StreamReader(oFile)

            sText = oReader.ReadToEnd

            LicenseBox.Text = sText

            oReader.Close()
            oFile.Close()

            ' The box is locked only after a successful read, so if reading throws, it stays
            ' editable.
            LicenseBox.ReadOnly = True

        Catch ex As Exception
            Call LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "fPassword", "LoadLicenseFile")
        Finally
            sText = vbNullString
        End Try

    End Sub

End Class
End Namespace
