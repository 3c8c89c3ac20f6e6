Imports System.DirectoryServices

Namespace Licensing
''' <summary>
''' Pages a directory search under SearchRoot on the caller's thread (RecipientPickerDialog runs
''' Search on its own thread): each hit is raised as ResultFound, the end as SearchCompleted.
''' Setting StopRequested ends the search before the next result.
''' </summary>
Friend Class DirectoryScanner
    Public Event ResultFound(ByVal objResult As SearchResult)
    Public Event SearchCompleted()

    Public Property SearchRoot As String
    Public Property Filter As String
    Public Property Username As String
    Public Property Password As String
    Public Property UseCredentials As Boolean
    Public Property PageSize As Integer
    Public Property PropertiesToLoad As String()
    Public Property StopRequested As Boolean

    Public Sub Search()
        Try
            Using root As DirectoryEntry = If(UseCredentials, New DirectoryEntry(SearchRoot, Username, Password), New DirectoryEntry(SearchRoot))
                Using searcher As New DirectorySearcher(root, Filter)
                    searcher.PageSize = PageSize
                    If PropertiesToLoad IsNot Nothing Then searcher.PropertiesToLoad.AddRange(PropertiesToLoad)
                    Using results As SearchResultCollection = searcher.FindAll()
                        For Each result As SearchResult In results
                            If StopRequested Then Exit For
                            RaiseEvent ResultFound(result)
                        Next
                    End Using
                End Using
            End Using
        Catch ex As Exception
            LicenseUtilities.WriteLog(LicenseUtilities.LogFilePath, Err.Number, ex.Message, "DirectoryScanner", "Search")
        Finally
            RaiseEvent SearchCompleted()
        End Try
    End Sub
End Class
End Namespace
