' Stand-in for the Windows shell's COM library Shell32 as Frm_PanelSettingOptions_TCAAT uses it to
' unzip a file: Shell.NameSpace(path) gives the Folder of a directory or of a .zip file (Nothing when
' there is neither), Folder.Items its entries, and Folder.CopyHere copies entries into a directory,
' extracting those of a .zip through System.IO.Compression. Existing files are replaced, with no
' dialog whatever the options.
Imports System.IO
Imports System.IO.Compression

Namespace Shell32

    Public Class Shell

        Public Function [NameSpace](vDir As Object) As Folder
            Dim path As String = Convert.ToString(vDir)
            If String.IsNullOrEmpty(path) Then Return Nothing
            If Directory.Exists(path) Then Return New Folder(System.IO.Path.GetFullPath(path), False)
            If File.Exists(path) AndAlso String.Equals(System.IO.Path.GetExtension(path), ".zip", StringComparison.OrdinalIgnoreCase) Then
                Return New Folder(System.IO.Path.GetFullPath(path), True)
            End If
            Return Nothing
        End Function

    End Class

    Public Class Folder

        Private ReadOnly location As String
        Private ReadOnly isZip As Boolean

        Friend Sub New(location As String, isZip As Boolean)
            Me.location = location
            Me.isZip = isZip
        End Sub

        ''' <summary>The top-level entries: files and folders of a directory, or of a .zip file.</summary>
        Public Function Items() As FolderItems
            Dim list As New List(Of FolderItem)
            If isZip Then
                Dim names As New List(Of String)
                Using archive As ZipArchive = ZipFile.OpenRead(location)
                    For Each entry As ZipArchiveEntry In archive.Entries
                        Dim top As String = entry.FullName.Replace("\"c, "/"c).Split({"/"c}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault()
                        If top IsNot Nothing AndAlso Not names.Contains(top) Then names.Add(top)
                    Next
                End Using
                For Each name As String In names
                    list.Add(New FolderItem(location, name))
                Next
            Else
                For Each entry As String In Directory.GetFileSystemEntries(location)
                    list.Add(New FolderItem(Nothing, entry))
                Next
            End If
            Return New FolderItems(list)
        End Function

        ''' <summary>Copies the FolderItems of a folder or .zip file, or a path, into this directory.</summary>
        Public Sub CopyHere(vItem As Object, Optional vOptions As Object = Nothing)
            If isZip Then Throw New NotSupportedException("Copying into a .zip file is not supported.")
            Dim sources As New List(Of FolderItem)
            If TypeOf vItem Is FolderItems Then
                sources.AddRange(DirectCast(vItem, FolderItems).List)
            ElseIf vItem IsNot Nothing Then
                sources.Add(New FolderItem(Nothing, System.IO.Path.GetFullPath(Convert.ToString(vItem))))
            End If
            For Each item As FolderItem In sources
                If item.ZipFile IsNot Nothing Then
                    ExtractEntry(item)
                Else
                    CopyPath(item.Path, System.IO.Path.Combine(location, System.IO.Path.GetFileName(item.Path)))
                End If
            Next
        End Sub

        Private Sub ExtractEntry(item As FolderItem)
            Dim root As String = System.IO.Path.GetFullPath(location).TrimEnd(System.IO.Path.DirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
            Using archive As ZipArchive = ZipFile.OpenRead(item.ZipFile)
                For Each entry As ZipArchiveEntry In archive.Entries
                    Dim name As String = entry.FullName.Replace("\"c, "/"c)
                    If Not (name = item.Name OrElse name.StartsWith(item.Name & "/")) Then Continue For
                    Dim target As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(root, name.Replace("/"c, System.IO.Path.DirectorySeparatorChar)))
                    If Not target.StartsWith(root, StringComparison.Ordinal) Then Continue For
                    If name.EndsWith("/") Then
                        Directory.CreateDirectory(target)
                    Else
                        Directory.CreateDirectory(System.IO.Path.GetDirectoryName(target))
                        entry.ExtractToFile(target, True)
                    End If
                Next
            End Using
        End Sub

        Private Shared Sub CopyPath(source As String, target As String)
            If Directory.Exists(source) Then
                Directory.CreateDirectory(target)
                For Each entry As String In Directory.GetFileSystemEntries(source)
                    CopyPath(entry, System.IO.Path.Combine(target, System.IO.Path.GetFileName(entry)))
                Next
            ElseIf File.Exists(source) Then
                File.Copy(source, target, True)
            End If
        End Sub

    End Class

    ''' <summary>The entries that Folder.Items gives, to be handed to CopyHere.</summary>
    Public Class FolderItems

        Friend ReadOnly List As List(Of FolderItem)

        Friend Sub New(list As List(Of FolderItem))
            Me.List = list
        End Sub

    End Class

    ''' <summary>A file or folder, or a top-level entry of a .zip file.</summary>
    Friend Class FolderItem

        Friend ReadOnly ZipFile As String
        Friend ReadOnly Name As String

        ''' <summary>For a .zip entry, its top-level name; else the full path.</summary>
        Friend Sub New(zipFile As String, name As String)
            Me.ZipFile = zipFile
            Me.Name = name
        End Sub

        Friend ReadOnly Property Path As String
            Get
                Return Name
            End Get
        End Property

    End Class

End Namespace
