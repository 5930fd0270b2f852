' Stand-in for the FtpSupport library that Start.exe uses: the FTP client members
' that 004_Start calls, doing the work through System.Net's FtpWebRequest.
' A server written as host:port is reached on that port.

Namespace FtpSupport

    Public Enum GenericRights
        Read = 1
    End Enum

    Public Enum FtpTransferType
        Ascii = 1
        Binary = 2
    End Enum

    ' One entry of a folder listing.
    Public Class Win32FindData
        Public FileName As String
        Public FileAttributes As FileAttributes
        Public LastWriteTime As Date
    End Class

    ' The contents of a file opened on the server, read from its start.
    Public Class FtpStream
        Inherits MemoryStream

        Friend Sub New(ByVal data() As Byte)
            MyBase.New(data, False)
        End Sub
    End Class

    Public Class FtpConnection
        Private ReadOnly _server As String
        Private ReadOnly _credentials As NetworkCredential
        Private _currentDirectory As String = "/"

        ' Logs in by listing the root folder; throws when the server, user or password is wrong.
        Public Sub New(ByVal server As String, ByVal user As String, ByVal password As String)
            If String.IsNullOrEmpty(server) Then Throw New ArgumentException("No FTP server given.")
            _server = server.Trim()
            If String.IsNullOrEmpty(user) Then user = "anonymous"
            _credentials = New NetworkCredential(user, If(password, ""))
            ReadText(WebRequestMethods.Ftp.ListDirectory, "/")
        End Sub

        ' Changes the current folder; a relative path is taken from the current one. Throws when it does not exist.
        Public Sub SetCurrentDirectory(ByVal path As String)
            Dim target As String = If(path.StartsWith("/"), path, _currentDirectory & "/" & path)
            target = Normalize(target)
            ReadText(WebRequestMethods.Ftp.ListDirectory, target & "/")
            _currentDirectory = target
        End Sub

        Public Function FileExist(ByVal name As String) As Boolean
            For Each entry As Win32FindData In FindFiles()
                If entry.FileAttributes <> FileAttributes.Directory AndAlso String.Equals(entry.FileName, name, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Public Function OpenFile(ByVal name As String, ByVal access As GenericRights, ByVal mode As FtpTransferType) As FtpStream
            Return New FtpStream(Download(Combine(name), mode))
        End Function

        Public Sub GetFile(ByVal remoteFile As String, ByVal localFile As String, ByVal failIfExists As Boolean, ByVal attributes As FileAttributes, ByVal mode As FtpTransferType)
            If failIfExists AndAlso File.Exists(localFile) Then Throw New IOException("The file " & localFile & " exists.")
            Dim data() As Byte = Download(Combine(remoteFile), mode)
            File.WriteAllBytes(localFile, data)
            File.SetAttributes(localFile, attributes)
        End Sub

        ' The entries of the current folder, with the times that the server lists.
        Public Function FindFiles() As Win32FindData()
            Dim result As New List(Of Win32FindData)
            Dim listing As String = ReadText(WebRequestMethods.Ftp.ListDirectoryDetails, _currentDirectory & "/")
            For Each line As String In listing.Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                Dim entry As Win32FindData = ParseListLine(line.TrimEnd(ControlChars.Cr))
                If entry IsNot Nothing Then result.Add(entry)
            Next
            Return result.ToArray()
        End Function

        ' A Unix-style LIST line: "drwxr-xr-x 1 owner group 0 Dec 15 21:11 name" or "... Dec 15  2025 name".
        Friend Shared Function ParseListLine(ByVal line As String) As Win32FindData
            Dim m As Match = Regex.Match(line, "^([d\-l])\S*\s+\S+\s+\S+\s+\S+\s+\d+\s+(\w{3})\s+(\d{1,2})\s+(\d{1,2}:\d{2}|\d{4})\s+(.+)$")
            If Not m.Success Then Return Nothing
            Dim entry As New Win32FindData
            entry.FileName = m.Groups(5).Value
            entry.FileAttributes = If(m.Groups(1).Value = "d", FileAttributes.Directory, FileAttributes.Normal)
            Dim month As Integer = Array.IndexOf(New String() {"jan", "feb", "mar", "apr", "may", "jun", "jul", "aug", "sep", "oct", "nov", "dec"}, m.Groups(2).Value.ToLowerInvariant()) + 1
            Dim day As Integer = CInt(m.Groups(3).Value)
            Dim timeOrYear As String = m.Groups(4).Value
            If timeOrYear.Contains(":") Then
                Dim parts() As String = timeOrYear.Split(":"c)
                Dim stamp As New Date(Date.Now.Year, month, day, CInt(parts(0)), CInt(parts(1)), 0)
                ' A listing with a time stands for the last twelve months.
                If stamp > Date.Now.AddDays(1) Then stamp = stamp.AddYears(-1)
                entry.LastWriteTime = stamp
            Else
                entry.LastWriteTime = New Date(CInt(timeOrYear), month, day)
            End If
            Return entry
        End Function

        Private Function Combine(ByVal name As String) As String
            If name.StartsWith("/") Then Return Normalize(name)
            Return Normalize(_currentDirectory & "/" & name)
        End Function

        Private Shared Function Normalize(ByVal path As String) As String
            path = Regex.Replace(path.Replace("\", "/"), "/{2,}", "/")
            If path.Length > 1 AndAlso path.EndsWith("/") Then path = path.TrimEnd("/"c)
            If Not path.StartsWith("/") Then path = "/" & path
            Return path
        End Function

        Private Function CreateRequest(ByVal method As String, ByVal path As String) As FtpWebRequest
            Dim request As FtpWebRequest = CType(WebRequest.Create(New Uri("ftp://" & _server & Uri.EscapeUriString(path))), FtpWebRequest)
            request.Method = method
            request.Credentials = _credentials
            request.UsePassive = True
            request.KeepAlive = False
            request.Proxy = Nothing
            Return request
        End Function

        Private Function ReadText(ByVal method As String, ByVal path As String) As String
            Using response As FtpWebResponse = CType(CreateRequest(method, path).GetResponse(), FtpWebResponse)
                Using reader As New StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                    Return reader.ReadToEnd()
                End Using
            End Using
        End Function

        Private Function Download(ByVal path As String, ByVal mode As FtpTransferType) As Byte()
            Dim request As FtpWebRequest = CreateRequest(WebRequestMethods.Ftp.DownloadFile, path)
            request.UseBinary = (mode = FtpTransferType.Binary)
            Using response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
                Using buffer As New MemoryStream
                    response.GetResponseStream().CopyTo(buffer)
                    Return buffer.ToArray()
                End Using
            End Using
        End Function
    End Class
End Namespace
