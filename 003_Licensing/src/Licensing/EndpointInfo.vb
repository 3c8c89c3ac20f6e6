Namespace Licensing
''' <summary>
''' One recipient picked in RecipientPickerDialog: Host holds its common name, Label its
''' distinguished name.
''' </summary>
Public Class EndpointInfo
    Public Property Host As String
    Public Property Label As String
End Class
End Namespace
