' Wraps System.Net.FtpWebRequest to list, upload, download, delete, rename and probe files and
' directories on one FTP host. Each operation builds a full URI from HostName plus a path, gets a
' request from GetFtpWebRequest, sets the FTP method, and reads the reply through
' GetResponseString, GetSize or a stream copy loop. GetFtpWebRequest applies the SSL and passive
' settings and the credentials to every request. Those settings, along with host, user and
' password, are held in fields that the constructors and properties fill. A failure to create a
' request is shown in a message box and becomes Nothing, False or 0. Later failures either return
' False or propagate, depending on the method.
Imports System.IO
Imports System.Net


Public Class HiFtpClient

    Private _HostName As String
    Private _UserName As String
    Private _Password As String
    Private _EnableSSL As Boolean
    Private _UsePassive As Boolean

    Public Property HostName As String
        Get
            If _HostName.ToLower.StartsWith("ftp://") Then
                Return _HostName
            Else
                Return "ftp://" & _HostName
            End If
        End Get
        Set(ByVal value As String)
            If value IsNot Nothing AndAlso value.ToLower.StartsWith("ftp://") Then
                _HostName = "ftp://" & Mid(value, 7)
            Else
                _HostName = "ftp://" & value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Len returns 0 for Nothing as well as for an empty string, so both an unset name and an empty
    ''' name log in as anonymous.
    ''' </summary>
    Public Property UserName As String
        Get
            'use 'anonymous'
            Return If(Len(_UserName) = 0, "anonymous", _UserName)
        End Get
        Set(ByVal value As String)
            _UserName = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' No credentials are stored, so requests use the anonymous user and a Nothing password.
    ''' UsePassive keeps its default of False, so the data connection is active.
    ''' </summary>
    Public Sub New(ByVal HostName As String, ByVal EnableSSL As Boolean)
        _HostName = HostName
        _EnableSSL = EnableSSL
    End Sub

    Public Sub New(ByVal HostName As String, ByVal UserName As String, ByVal Password As String, ByVal EnableSSL As Boolean, ByVal UsePassive As Boolean)
        _HostName = HostName
        _UserName = UserName
        _Password = Password
        _EnableSSL = EnableSSL
        _UsePassive = UsePassive
    End Sub

    ' List directory contents
    Public Function ListDirectory(Optional ByVal Directory As String = "") As List(Of String)
        ' Sends NLST, which returns bare names, and splits the reply into one entry per line. The
        ' result is Nothing when the request cannot be built, when the reply is empty, or when the
        ' reply contains no line break.
        Dim directorylist As New List(Of String)
        Dim myFtpWebRequest As FtpWebRequest
        Try
            myFtpWebRequest = GetFtpWebRequest(GetDirectoryUri(Directory))
        Catch ex As Exception
            MsgBox("HiFtpClient.ListDriectory() failed!" & vbCrLf & "Directory=" & Directory & vbCrLf & ex.Message)
            Return Nothing
        End Try
        myFtpWebRequest.Method = "NLST"

        Dim lineSeparator As String
        Dim resp As String = GetResponseString(myFtpWebRequest)
        If VBUtil.IsEmpty(resp) Then Return Nothing
        lineSeparator = Space(0)
        ' The longer separators are tested first because they contain the shorter ones. Testing Lf
        ' before CrLf would leave a trailing Cr on every name.
        If resp.Contains(ControlChars.Cr & ControlChars.CrLf) Then
            lineSeparator = ControlChars.Cr & ControlChars.CrLf
        ElseIf resp.Contains(ControlChars.CrLf) Then
            lineSeparator = ControlChars.CrLf
        ElseIf resp.Contains(ControlChars.Lf) Then
            lineSeparator = ControlChars.Lf
        ElseIf resp.Contains(ControlChars.Cr) Then
            lineSeparator = ControlChars.Cr
        End If
        If lineSeparator.Length = 0 Then Return Nothing
        ' Trim removes any leading or trailing Cr and Lf characters, so Split gives no empty last
        ' entry. For example, "a" CrLf "b" CrLf is trimmed to "a" CrLf "b", which splits into
        ' {"a","b"}.
        resp = resp.Trim(lineSeparator.ToCharArray())

        ' VB Split with a string delimiter splits on the whole separator sequence, not on its
        ' single characters.
        Dim nameArray As String() = Split(resp, lineSeparator)
        directorylist.AddRange(nameArray)
        Return directorylist
    End Function

    ''' <summary>
    ''' LIST returns one detail line per entry. The raw text and the requested directory are passed
    ''' unchanged to FtpDirectory, and the result is Nothing when the reply is empty.
    ''' </summary>
    Public Function ListDirectoryDetails(ByVal Directory As String) As FtpDirectory
        Dim myUri As String = GetDirectoryUri(Directory)
        Dim myFtpWebRequest As FtpWebRequest
        Try
            myFtpWebRequest = GetFtpWebRequest(myUri)
        Catch ex As Exception
            MsgBox("HiFtpClient.ListDriectoryDetails() failed!" & vbCrLf & "Directory=" & Directory & vbCrLf & ex.Message)
            Return Nothing
        End Try
        myFtpWebRequest.Method = "LIST"

        Dim resp As String = GetResponseString(myFtpWebRequest)
        If VBUtil.IsEmpty(resp) Then Return Nothing
        Dim ftpdirectory As FtpDirectory = New FtpDirectory(resp, Directory)
        Return ftpdirectory
    End Function


    ' ---------------------------------- File Operations ----------------------------------
    ' SourceFilePath should be local path
    ' TargetFilePath should be relative path start from FTP home directory
    ' But if target file in the sub directory of FTP home directory, the the TargetFilePath
    '   can be <Dir1/Dir2/targetfilename>
    ' if target file in the FTP home directory, TargetFilePath can be <TargetFileName>
    ' Upload a file
    Public Function UploadFile(ByVal SourceFilePath As String, ByVal TargetFilePath As String) As Boolean
        ' A missing local source throws to the caller, while the later failures below show a
        ' message and return False.
        If Not File.Exists(SourceFilePath) Then Throw New ApplicationException("HiFtpClient.UploadFile() failed!" & vbCrLf & _
                                                "Source file [" & SourceFilePath & "] is not exist!")

        Dim myFileInfo As FileInfo = New FileInfo(SourceFilePath)
        Dim myTargetURI As String = GetURI(TargetFilePath)
        Dim myFtpWebRequest As FtpWebRequest
        Try
            myFtpWebRequest = GetFtpWebRequest(myTargetURI)
        Catch ex As Exception
            MsgBox("HiFtpClient.UploadFile() failed!" & vbCrLf & "myTargetURI=" & myTargetURI & vbCrLf & ex.Message)
            Return False
        End Try
        ' Specify the command to be sent to the server 
        With myFtpWebRequest
            .Method = WebRequestMethods.Ftp.UploadFile
            .UseBinary = True
            ' The announced length is the local file size taken before the stream is opened.
            .ContentLength = myFileInfo.Length
        End With

        Dim myFileStream As FileStream = myFileInfo.OpenRead()
        ' The copy loop keeps going only while a read fills the whole 2048-byte buffer. A
        ' 5000-byte file is read as 2048, 2048 and 904 bytes and then stops. A 4096-byte file ends
        ' with a read of 0 bytes and a zero-length write.
        Dim myBuffer(2047) As Byte
        Dim length As Int32
        Dim myRequestStream As Stream

        Try
            ' Opening the request stream is the point where the server accepts or refuses the
            ' transfer. On refusal, the local file is closed before returning.
            myRequestStream = myFtpWebRequest.GetRequestStream()
        Catch ex As Exception
            MsgBox("HiFtpClient.UploadFile() failed!" & vbCrLf & "TargetURI=" & myTargetURI & vbCrLf & ex.Message)
            myFileStream.Close()
            Return False
        End Try

        Try
            Do
                length = myFileStream.Read(myBuffer, 0, 2048)
                myRequestStream.Write(myBuffer, 0, length)
            Loop While length >= 2048
            ' Closing the request stream ends the data transfer; the server reply is not read
            ' afterwards.
            myRequestStream.Close()
        Catch ex As Exception
            ' A failed write or a refused transfer ends the upload; the request is aborted so its
            ' data connection is released.
            myFtpWebRequest.Abort()
            MsgBox("HiFtpClient.UploadFile() failed!" & vbCrLf & "TargetURI=" & myTargetURI & vbCrLf & ex.Message)
            Return False
        Finally
            myFileStream.Close()
        End Try
        myFtpWebRequest = Nothing
        Return True
    End Function

    ' 1. Source file is the name of FTP server file (on FTP server)
    ' 2. Target file is the name of client file (on local host)
    ' So the source file is the relative path of FTP home directory
    ' While the target file is local path
    Public Function DownloadFile(ByVal SourceFilePath As String, ByVal TargetFilePath As String, Optional ByVal OverwriteExistFile As Boolean = False) As Boolean
        ' With OverwriteExistFile set, an existing local file is truncated by FileInfo.Create
        ' further down instead of raising this error.
        If File.Exists(TargetFilePath) And OverwriteExistFile = False Then
            Throw New ApplicationException("HiFtpClient.DownloadFile() failed!" & vbCrLf & _
                                        "Target file [" & TargetFilePath & "] already exists")
        End If

        ' Get the object used to communicate with the server.
        Dim mySourceURI As String = HostName & IIf(SourceFilePath.StartsWith("/"), "", "/") & SourceFilePath
        Dim myFtpWebRequest As FtpWebRequest
        Try
            myFtpWebRequest = GetFtpWebRequest(mySourceURI)
        Catch ex As Exception
            MsgBox("Error: HiFtpClient.DownloadFile() failed!" & vbCrLf & "mySourceUri=" & mySourceURI & vbCrLf & ex.Message)
            Return False
        End Try

        With myFtpWebRequest
            ' The download uses RETR in binary mode, so the bytes are copied without any
            ' line-ending conversion.
            .Method = WebRequestMethods.Ftp.DownloadFile
            .UseBinary = True
        End With

        Dim myFtpWebResponse As FtpWebResponse
        Try
            ' GetResponse sends the command and opens the data connection. A refusal, such as a
            ' missing remote file, surfaces here as an exception.
            myFtpWebResponse = myFtpWebRequest.GetResponse()
        Catch ex As Exception
            MsgBox("Error: HiFtpClient.DownloadFile() failed!" & vbCrLf & "mySourceUri=" & mySourceURI & vbCrLf & ex.Message)
            Return False
        End Try

        Dim myResponseStream As Stream = myFtpWebResponse.GetResponseStream
        Try
            myResponseStream = myFtpWebResponse.GetResponseStream
        Catch ex As Exception
            MsgBox("Error: HiFtpClient.DownloadFile() Failed!" & vbCrLf & "SourceUri=" & mySourceURI & vbCrLf & ex.Message)
            Return False
        End Try

        Dim myFileInfo As FileInfo = New FileInfo(TargetFilePath)
        Dim strmFile As Stream
        Try
            ' If the local file cannot be created, the open response is closed and the exception
            ' propagates to the caller, unlike the False returns elsewhere in this method.
            strmFile = myFileInfo.Create()
        Catch
            myFtpWebResponse.Close()
            Throw
        End Try
        Dim myBuffer(2047) As Byte
        Dim readCount As Integer
        Try
            ' Reads until Read returns 0, which marks the end of the remote data. The final write
            ' of zero bytes has no effect.
            Do
                readCount = myResponseStream.Read(myBuffer, 0, myBuffer.Length)
                strmFile.Write(myBuffer, 0, readCount)
            Loop While readCount <> 0
            strmFile.Flush()
            strmFile.Close()
        Catch ex As Exception
            strmFile.Close()
            ' On a failed transfer the partly written local file is removed so no truncated copy
            ' is left behind, and the download reports failure.
            myFileInfo.Delete()
            MsgBox("Error: HiFtpClient.DownloadFile() Failed!" & vbCrLf & "SourceUri=" & mySourceURI & vbCrLf & ex.Message)
            Return False
        Finally
            ' The Finally block runs on both success and failure, so the data connection is
            ' released whether True or False is returned.
            myResponseStream.Close()
            myFtpWebResponse.Close()
        End Try
        Return True
    End Function

    ' Delete a file
    Public Function FtpDelete(ByVal FilePath As String) As Boolean
        ' Any error while getting the response, such as a missing file, gives False without a
        ' message.
        Dim myURI As String = GetURI(FilePath)
        ' Get the object used to communicate with the server.
        Dim myFtpWebRequest As FtpWebRequest
        Try
            myFtpWebRequest = GetFtpWebRequest(myURI)
        Catch ex As Exception
            MsgBox("Error: HiFtpClient.FtpDelete()!" & vbCrLf & "FilePath=" & FilePath & vbCrLf & ex.Message)
            Return False
        End Try
        myFtpWebRequest.Method = WebRequestMethods.Ftp.DeleteFile

        Dim resp As String
        Try
            resp = GetResponseString(myFtpWebRequest)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ' check if file exists
    Public Function FtpFileExists(ByVal FilePath As String) As Boolean
        ' Existence is tested with a SIZE request. Only a WebException whose message contains the
        ' FTP reply code 550 (file unavailable) counts as absent; any other error propagates,
        ' including the ApplicationException for an empty path.
        Try
            Dim myFileSize As Long = GetFtpFileSize(FilePath)
            Return True
        Catch ex As Exception
            If TypeOf ex Is WebException Then
                If ex.Message.Contains("550") Then
                    Return False
                End If
                Throw
            End If
            Throw
        End Try
    End Function

    ' Check if directory exists
    Public Function FtpDirectoryExists(ByVal Directory As String) As Boolean
        ' An empty path stands for the FTP home directory, which is taken to exist.
        If Directory.Length = 0 Then Return True
        ' return array
        Dim dirtree As String() = GetDirectoryArray(Directory)

        If VBUtil.IsEmpty(dirtree) Then Return False
        Dim curDir As String = Space(0)
        Dim N As Integer = 0
        ' The walk starts from the home listing. Each path segment must appear in the NLST listing
        ' of the path built so far.
        Dim dirlist As List(Of String) = ListDirectory("")

        ' For "/a/b", the segments are {"a","b"}: "a" must be in the home listing, then "b" must
        ' be in ListDirectory("a"). A trailing slash adds an empty segment that no listing
        ' contains, so the result is False.
        Do While N <= dirtree.Length - 1
            ' curDir grows one segment per pass, for example "a" and then "a/b", and becomes the
            ' path listed for the next check.
            curDir &= IIf(curDir.Length > 0, "/", "") & dirtree(N)
            ' check if current name is in previous entries
            If dirlist Is Nothing OrElse Not dirlist.Contains(dirtree(N)) Then Return False
            N += 1
            ' get next directory content to check next entry
            dirlist = ListDirectory(curDir)
        Loop
        Return True
    End Function

    ' Get File Size
    Public Function GetFtpFileSize(ByVal FilePath As String) As Long
        ' Empty paths and paths starting with a backslash are rejected before any request is made;
        ' both throw to the caller.
        If FilePath.Length = 0 Then Throw New ApplicationException("Error: HiFtpClient.GetFtpFileSize() failed" & vbCrLf & _
                                                                   "FilePath can not be empty.")

        If FilePath.StartsWith("\") Then Throw New ApplicationException("Error: HiFtpClient.GetFtpFileSize() failed" & vbCrLf & _
                                                                        "Leading character <\> is illegel in the filepath.")

        Dim myURI As String = HostName & IIf(FilePath.StartsWith("/"), "", "/") & FilePath
        Dim myFtpWebRequest As FtpWebRequest
        Try
            myFtpWebRequest = GetFtpWebRequest(myURI)
        Catch ex As Exception
            MsgBox("Error: HiFtpClient.GetFtpFileSize() failed" & vbCrLf & "myURI=" & myURI & vbCrLf & ex.Message)
            Return 0
        End Try

        myFtpWebRequest.EnableSsl = _EnableSSL
        myFtpWebRequest.Method = WebRequestMethods.Ftp.GetFileSize

        ' The size comes from the ContentLength that FtpWebRequest reports for the SIZE reply.
        Dim myFileSize As Long = GetSize(myFtpWebRequest)
        Return myFileSize
    End Function

    Public Function FtpRename(ByVal SourceFilePath As String, ByVal TargetFilePath As String) As Boolean
        ' Both checks use SIZE probes through FtpFileExists, so a missing source or an existing
        ' target throws before any rename is sent.
        If Not FtpFileExists(SourceFilePath) Then Throw New IO.FileNotFoundException("HiFtpClient.FtpRename Error!" & vbCrLf & _
                                                            "Source File [" & SourceFilePath & "] not found")

        ' The paths are compared as plain strings, so "a.txt" and "/a.txt" count as different.
        If TargetFilePath = SourceFilePath Then Throw New ApplicationException("HiFtpClient.FtpRename Error!" & vbCrLf & _
                                                            "Source and target are the same")

        If FtpFileExists(TargetFilePath) Then Throw New IO.FileNotFoundException("HiFtpClient.FtpRename Error!" & vbCrLf & _
                                                        "Target File [" & TargetFilePath & "] already exists")

        Dim myURI As String = GetURI(SourceFilePath)
        Dim myFtpWebRequest As FtpWebRequest
        Try
            myFtpWebRequest = GetFtpWebRequest(myURI)
        Catch ex As Exception
            MsgBox("Error: HiFtpClient.FtpRename() failed!" & vbCrLf & _
                   "SourceFilePath=" & SourceFilePath & vbCrLf & _
                   "TargetFilePath=" & TargetFilePath & vbCrLf & _
                   ex.Message)
            Return False
        End Try

        With myFtpWebRequest
            .EnableSsl = _EnableSSL
            ' "RENAME" is the method string FtpWebRequest uses for a rename. RenameTo receives the
            ' target path exactly as given.
            .Method = "RENAME"
            .RenameTo = TargetFilePath
        End With

        Dim resp As String
        Try
            resp = GetResponseString(myFtpWebRequest)
        Catch ex As Exception
            MsgBox("Error: HiFtpClient.FtpRename() failed!" & vbCrLf & _
               "SourceFilePath=" & SourceFilePath & vbCrLf & _
               "TargetFilePath=" & TargetFilePath & vbCrLf & _
               ex.Message)
            Return False
        End Try
        Return True
    End Function

    ' ---------------------------------- Directory Operations ----------------------------------

    ' Create a new directory
    Public Function FtpCreateDirectory(ByVal Directory As String) As Boolean
        ' A single MKD is sent for the whole path. Any error in the reply gives False without a
        ' message.
        Dim myURI As String = GetDirectoryUri(Directory)
        Dim myFtpWebRequest As FtpWebRequest
        Try
            myFtpWebRequest = GetFtpWebRequest(myURI)
        Catch ex As Exception
            MsgBox("Error: HiFtpClient.FtpCreateDirectory() failed!" & vbCrLf & _
                    "Directory=" & Directory & vbCrLf & ex.Message)
            Return False
        End Try

        With myFtpWebRequest
            .EnableSsl = _EnableSSL
            .Method = WebRequestMethods.Ftp.MakeDirectory
        End With

        Dim resp As String
        Try
            resp = GetResponseString(myFtpWebRequest)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ' Delete a directory
    Public Function FtpDeleteDirectory(ByVal Directory As String) As Boolean
        ' A single RMD is sent for the path. Any error in the reply gives False without a message.
        Dim myURI As String = GetDirectoryUri(Directory)
        Dim myFtpWebRequest As FtpWebRequest
        Try
            myFtpWebRequest = GetFtpWebRequest(myURI)
        Catch ex As Exception
            MsgBox("Error: HiFtpClient.FtpDeleteDirectory() failed!" & vbCrLf & _
                      "Directory=" & Directory & vbCrLf & ex.Message)
            Return False
        End Try

        With myFtpWebRequest
            .EnableSsl = _EnableSSL
            .Method = WebRequestMethods.Ftp.RemoveDirectory
        End With

        Dim resp As String
        Try
            resp = GetResponseString(myFtpWebRequest)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ' return full path of a file for FTP  URI
    Private Function GetURI(ByVal FilePath As String) As String
        Dim myURI As String = HostName & IIf(FilePath.StartsWith("/"), "", "/") & FilePath
        Return myURI
    End Function

    Private Function GetFtpWebRequest(ByVal URI As String) As FtpWebRequest
        Dim myFtpWebRequest As FtpWebRequest
        Try
            ' A creation error is shown here and then rethrown, so each caller's own Catch shows a
            ' second message before returning its failure value.
            myFtpWebRequest = FtpWebRequest.Create(URI)
        Catch ex As Exception
            MsgBox("HiFtpClient.GetRequest Failed!" & vbCrLf & "URI=" & URI & vbCrLf & ex.Message)
            Throw
        End Try

        With myFtpWebRequest
            .EnableSsl = _EnableSSL
            .UsePassive = _UsePassive
            .Credentials = GetCredentials()
            ' With KeepAlive off, the control connection is closed after each request, so every
            ' call logs in again with the current settings.
            .KeepAlive = False
        End With
        Return myFtpWebRequest

    End Function

    ''' <summary>
    ''' The credential is built from the properties rather than the fields, so the anonymous
    ''' fallback for an empty user name applies.
    ''' </summary>
    Private Function GetCredentials() As ICredentials
        'System.Net.ICredentials
        Return New NetworkCredential(UserName, Password)
    End Function

    Private Function GetDirectoryUri(ByVal Directory As String) As String
        Dim myUri As String
        ' An empty directory maps to the bare host URI without a trailing slash, which addresses
        ' the FTP home.
        If Directory.Length = 0 Then
            myUri = HostName
        Else
            myUri = HostName & IIf(Directory.StartsWith("/"), "", "/") & Directory
        End If
        Return myUri
    End Function

    Private Function GetDirectoryArray(ByVal Directory As String) As String()
        Dim resp As String
        ' Only one leading slash is removed before splitting, so "/a/b" gives {"a","b"}, while
        ' "//a" gives {"","a"}.
        If Directory.StartsWith("/") Then
            resp = Directory.Substring(1)
        Else
            resp = Directory
        End If

        ' Get directory names into the array
        Dim N As String() = Split(resp, "/")
        Return N
    End Function

    Private Function GetResponseString(ByVal FtpWebRequest As FtpWebRequest) As String
        Dim resp As String = ""
        Dim myFtpWebResponse As FtpWebResponse
        ' GetResponse is called outside the Try, so a server refusal reaches the caller as a
        ' WebException before any stream is opened.
        myFtpWebResponse = FtpWebRequest.GetResponse()
        Try
            Dim myResponseStream As Stream = myFtpWebResponse.GetResponseStream
            Dim myStreamReader As StreamReader = New StreamReader(myResponseStream)
            resp = myStreamReader.ReadToEnd()
            myStreamReader.Close()
            myResponseStream.Close()
        Finally
            ' Closing the response also releases its stream when the read failed.
            myFtpWebResponse.Close()
        End Try
        Return resp
    End Function

    ''' <summary>
    ''' The Using block disposes of the response even if reading ContentLength throws.
    ''' </summary>
    Private Function GetSize(ByVal ftp As FtpWebRequest) As Long
        Dim fileSize As Long
        Using ftpResponse As FtpWebResponse = ftp.GetResponse()
            fileSize = ftpResponse.ContentLength
            ftpResponse.Close()
        End Using
        Return fileSize
    End Function

End Class
