Imports System.Net

''' <summary>
''' Probes an FTP path by issuing a listing request and judging the outcome of the request.
''' </summary>
Public Class FTPHelper
    ''' <summary>
    ''' Returns True when the listing succeeds and False only on a protocol error with status 550
    ''' (file unavailable); every other failure is rethrown. The response is closed in Finally on
    ''' every path.
    ''' </summary>
    Public Shared Function DirExists(ByVal cred As NetworkCredential, ByVal uri As String) As Boolean

        Dim request As WebRequest = WebRequest.Create(uri)
        request.Proxy = Nothing
        request.Credentials = cred
        request.Method = WebRequestMethods.Ftp.ListDirectory

        Dim resp As WebResponse = Nothing
        Try
            resp = request.GetResponse()
            Return True
        Catch ex As WebException
            Dim response = TryCast(ex.Response, FtpWebResponse)
            If ex.Status = WebExceptionStatus.ProtocolError AndAlso response.StatusCode = FtpStatusCode.ActionNotTakenFileUnavailable Then
                Return False
            End If

            Throw
        Finally
            If resp IsNot Nothing Then
                resp.Close()
            End If
        End Try
    End Function


    ''' <summary>
    ''' Follows the same rule as DirExists but uses a detailed listing: success means the path
    ''' exists, 550 means it does not, and anything else is rethrown.
    ''' </summary>
    Public Shared Function FileExists(ByVal cred As NetworkCredential, ByVal uri As String) As Boolean

        Dim request As WebRequest = WebRequest.Create(uri)
        request.Proxy = Nothing
        request.Credentials = cred
        request.Method = WebRequestMethods.Ftp.ListDirectoryDetails

        Dim resp As WebResponse = Nothing
        Try
            resp = request.GetResponse()
            Return True
        Catch ex As WebException
            Dim response = TryCast(ex.Response, FtpWebResponse)
            If ex.Status = WebExceptionStatus.ProtocolError AndAlso response.StatusCode = FtpStatusCode.ActionNotTakenFileUnavailable Then
                Return False
            End If

            Throw
        Finally
            If resp IsNot Nothing Then
                resp.Close()
            End If
        End Try
    End Function

End Class
