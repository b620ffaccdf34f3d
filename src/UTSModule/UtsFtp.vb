Imports System.IO
Imports System.Net

Namespace UTSModule
    ''' <summary>
    ''' FTP client for the server set by InitConnectParams. Remote paths such as
    ''' \Data\Firmware\name.hex are taken relative to the FTP root.
    ''' </summary>
    Public Class UtsFtp
        Private Shared _host As String
        Private Shared _port As Integer
        Private Shared _user As String
        Private Shared _password As String

        Public Shared Sub InitConnectParams(host As String, port As Integer, user As String, password As String)
            _host = host
            _port = port
            _user = user
            _password = password
        End Sub

        Public Shared Function CreateObject() As UtsFtp
            Return New UtsFtp()
        End Function

        Private Function CreateRequest(remotePath As String, method As String) As FtpWebRequest
            Dim uri = $"ftp://{_host}:{_port}/{remotePath.Replace("\", "/").TrimStart("/"c)}"
            Dim request = CType(WebRequest.Create(uri), FtpWebRequest)
            request.Method = method
            request.Credentials = New NetworkCredential(_user, _password)
            Return request
        End Function

        ''' <summary>
        ''' Asks for the file's modification time, which the server answers only for an existing file.
        ''' </summary>
        Public Function FtpFileExists(remotePath As String) As Boolean
            Try
                Using response = CreateRequest(remotePath, WebRequestMethods.Ftp.GetDateTimestamp).GetResponse()
                End Using
                Return True
            Catch ex As WebException
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns 1 when the local file was stored at remotePath, 0 when the upload failed.
        ''' </summary>
        Public Function FtpUpload2(remotePath As String, localPath As String) As Integer
            Try
                Dim request = CreateRequest(remotePath, WebRequestMethods.Ftp.UploadFile)
                Dim bytes = File.ReadAllBytes(localPath)
                Using stream = request.GetRequestStream()
                    stream.Write(bytes, 0, bytes.Length)
                End Using
                Using response = request.GetResponse()
                End Using
                Return 1
            Catch ex As WebException
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Deletes the file at remotePath. A file that is not there, or a refusal, is ignored.
        ''' </summary>
        Public Sub FtpDeleteFile(remotePath As String)
            Try
                Using response = CreateRequest(remotePath, WebRequestMethods.Ftp.DeleteFile).GetResponse()
                End Using
            Catch ex As WebException
            End Try
        End Sub
    End Class
End Namespace
