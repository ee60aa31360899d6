' Extracts zip archives onto disk and packs a single file into a new zip archive, using
' SharpZipLib with an optional password. Unzip walks each entry, skips names with a
' parent-directory segment, creates the entry's folder under the destination and streams its bytes
' to disk through saveFile. ZipFile reads the whole input into memory and hands it to the archive
' through MemoryDataSource inside one update. The overloads without a password pass an empty
' string, so no password is set.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Public Class ZipManager

    ''' <summary>
    ''' Copies inStream to destPath in 1024-byte chunks until Read returns 0, then disposes both
    ''' streams, so the caller gives up ownership of inStream.
    ''' </summary>
    Private Shared Function saveFile(inStream As Stream, destPath As String) As Integer
        Dim outStream As FileStream = Nothing

        Try
            outStream = New FileStream(destPath, FileMode.Create)
            Dim buf As Byte() = New Byte(1024) {}
            Dim len As Integer = inStream.Read(buf, 0, 1024)
            While len > 0
                outStream.Write(buf, 0, len)
                len = inStream.Read(buf, 0, 1024)
            End While
        Finally
            If inStream IsNot Nothing Then
                inStream.Dispose()
            End If
            If outStream IsNot Nothing Then
                outStream.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Each GetSource call wraps the same byte array in a fresh MemoryStream that starts at
    ''' position zero.
    ''' </summary>
    Public Class MemoryDataSource
        Implements ICSharpCode.SharpZipLib.Zip.IStaticDataSource

        Public StreamData As Byte()

        Public Sub New(Strdata As Byte())
            StreamData = Strdata

        End Sub

        Public Function GetSource() As Stream Implements IStaticDataSource.GetSource

            Return New MemoryStream(StreamData)

        End Function
    End Class

    Private Shared Function HasParentSegment(entryName As String) As Boolean
        For Each segment As String In entryName.Split("/"c, "\"c)
            ' A segment made only of dots and spaces that holds ".." once spaces are dropped is a parent
            ' step, so "a/../b" and "a/. ./b" match but "a..b" does not.
            If segment.Replace(" ", "").Contains("..") AndAlso segment.Trim(" "c, "."c) = "" Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the archive's total entry count, not the number of files written: entries "docs/",
    ''' "docs/a.txt" and "../x" return 3 while only a.txt is extracted. destPath is joined by plain
    ''' concatenation, so it should end with a separator.
    ''' </summary>
    Public Shared Function Unzip(pathZipFile As String, destPath As String, password As String) As Integer

        Dim rtn As Integer
        Dim dirFile As String
        Dim filen As String

        If pathZipFile = "" Then
            Return 0
        End If

        Dim s As New ICSharpCode.SharpZipLib.Zip.ZipFile(pathZipFile)
        Try

            If password <> "" Then

                s.Password = password

            End If

            rtn = CInt(s.Count)

            For Each zfile As ZipEntry In s

                If HasParentSegment(zfile.Name) Then
                    Continue For
                End If

                ' For "docs/a.txt", filen is "a.txt" and dirFile is "docs", so the file lands at
                ' destPath & "docs\a.txt". A folder entry such as "docs/" has an empty file name
                ' and writes nothing.
                filen = System.IO.Path.GetFileName(zfile.Name)
                dirFile = System.IO.Path.GetDirectoryName(zfile.Name)

                If filen <> "" Then

                    If dirFile <> "" Then

                        If Not Directory.Exists(destPath & dirFile) Then
                            Directory.CreateDirectory(destPath & dirFile)
                        End If

                        dirFile = dirFile & "\"

                    Else

                        ' Root-level entries get a leading backslash, giving destPath & "\a.txt".
                        dirFile = dirFile & "\"

                    End If

                    saveFile(s.GetInputStream(zfile), destPath & dirFile & filen)



                End If
            Next

        Finally
            s.Close()
        End Try
        Return rtn

    End Function

    Public Shared Function Unzip(pathZipFile As String, destPath As String) As Integer

        Return Unzip(pathZipFile, destPath, "")
    End Function

    ''' <summary>
    ''' Returns 0 without creating an archive when the input file is missing, and 1 otherwise.
    ''' </summary>
    Public Shared Function ZipFile(pathInputFile As String, pathZipFile As String, password As String) As Integer

        Dim z As ICSharpCode.SharpZipLib.Zip.ZipFile
        Dim fileData As Byte()

        If Not File.Exists(pathInputFile) Then
            Return 0
        End If

        fileData = My.Computer.FileSystem.ReadAllBytes(pathInputFile)
        Dim mem As New MemoryDataSource(fileData)

        z = ICSharpCode.SharpZipLib.Zip.ZipFile.Create(pathZipFile)
        Try

            If password <> "" Then

                z.Password = password

            End If

            ' Add only stages the entry, and it is written at CommitUpdate.
            z.BeginUpdate()

            ' The entry is stored under the bare file name, without the input's folders.
            z.Add(mem, Path.GetFileName(pathInputFile))



            z.CommitUpdate()

        Finally
            z.Close()
        End Try
        Return 1

    End Function

    Public Shared Function ZipFile(pathInputFile As String, pathZipFile As String) As Integer

        Return ZipFile(pathInputFile, pathZipFile, "")

    End Function
End Class
