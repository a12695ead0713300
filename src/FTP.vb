Imports System.Net
Imports System.IO
Imports System.Text

''' <summary>
''' Registers this copy of the program with an FTP server. It checks that the shared base directory
''' can be listed and creates a subdirectory named from RakuUserID. It then writes a Shift_JIS text
''' file of program, user, machine and shop values and uploads it under a .dat name. Finally it
''' deletes or renames the local copy. PcUserWriteGo drives this sequence and records the outcome as
''' FtpLog in the application's saved settings. RakuUserID and RakuposKey are module-wide values
''' read and assigned here, so the server paths depend on when they are set.
''' </summary>
Module FTP
#Region "FTPチェック"
    ''' <summary>
    ''' Returns True only when the listing of the base directory succeeds. A missing directory
    ''' returns False, and any other error, including one rethrown by DirExists, jumps to Err_ and
    ''' also returns False. On success it also attempts the per-user MKD, whose outcome does not
    ''' change the result.
    ''' </summary>
    Public Function FtpOk() As Boolean
        On Error GoTo Err_

        ''''''''''''''''''ｶｸﾆﾝ
        Dim nc As New NetworkCredential("FTP_USER", "FTP_PASSWORD")
        If Not FTPHelper.DirExists(nc, "ftp://ftp.files.example/data_lib") Then
            Return False
        End If
        FtpMakeDirectory()
        Return True
Err_:
        Return False
    End Function

    ''' <summary>
    ''' Sends MKD for the subdirectory named from RakuUserID. Any failure, such as the directory
    ''' already existing, is caught and ignored, so callers cannot tell whether it was created.
    ''' </summary>
    Public Function FtpMakeDirectory() As Boolean


        Dim strFdir As String = "ftp://ftp.files.example/data_lib/" & RakuUserID
        Try
            Dim ftpReq As FtpWebRequest = CType(FtpWebRequest.Create(strFdir), FtpWebRequest)

            ftpReq.Credentials = New NetworkCredential("FTP_USER", "FTP_PASSWORD")
            ftpReq.Method = "MKD"
            ftpReq.KeepAlive = False

            Dim ftpRes As FtpWebResponse = CType(ftpReq.GetResponse(), FtpWebResponse)

            ftpRes.Close()
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' ﾌｧｲﾙ登録処理
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="strPcFolder"></param>
    ''' <param name="strFtpSubFolder"></param>
    ''' <param name="blnPcFileNokosu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FtpUp(strFileName As String, strPcFolder As String, strFtpSubFolder As String, blnPcFileNokosu As Boolean) As String

        ' Returns an empty string on success and "Err" if any step fails. The local file is read
        ' from strPcFolder, and the local file is removed or kept only after the server has
        ' answered the upload.
        On Error GoTo Err_
        Dim strFtpReName As String

        ' Creates the local folder when Dir finds no directory by that name, so the FileStream
        ' path below can exist.
        If Dir(strPcFolder, vbDirectory) = "" Then
            MkDir(strPcFolder)
        End If

        Console.Write(strFileName)
        Dim request As System.Net.FtpWebRequest     'Create a request
        Dim strFtpDir As String = "ftp://ftp.files.example/data_lib/" & strFtpSubFolder
        ' Swaps the last three characters for dat, so report.txt is stored on the server as
        ' report.dat; the name is assumed to end in a three-letter extension.
        Dim strDLfile As String = Left(strFileName, Len(strFileName) - 3) & "dat"


        Dim strFullPath As String = strFtpDir & "/" & strDLfile
        request = CType(WebRequest.Create(strFullPath), FtpWebRequest)

        'Sets the credential
        request.Credentials = New NetworkCredential("FTP_USER", "FTP_PASSWORD")

        'Command for upload
        request.Method = WebRequestMethods.Ftp.UploadFile
        '04-18の変更
        request.KeepAlive = False
        ' UseBinary False sends in ASCII transfer mode, and UsePassive False uses active mode,
        ' where the server opens the data connection back to the client.
        request.UseBinary = False
        request.UsePassive = False

        '-------------------------------------------------------
        'WebのFtpWebRequestオブジェクトはストリーミングでアップする
        '-------------------------------------------------------

        'Set Stream 
        Dim reqStream As System.IO.Stream = request.GetRequestStream()

        '-------------------------------------------------------
        'ここで内部的にローカルファイルの読み込みを行っている
        '-------------------------------------------------------

        'Write File By Byte
        Dim k As New FileStream(strPcFolder & "\" & strFileName, FileMode.Open, FileAccess.Read)
        ' Copies the file in 1024-byte chunks. Read returns 0 only at end of file, which ends the
        ' loop, and each Write sends only the c bytes actually read, so a short last chunk is not
        ' padded.
        Dim buff(1023) As Byte
        Do
            Dim c As Integer = k.Read(buff, 0, buff.Length)   '---------------------------->ここでファイルから読み込んでいる
            If c = 0 Then    'If For End
                Exit Do
            End If
            reqStream.Write(buff, 0, c)   '---------------------------------------->ここでファイルに書き込んでいる

        Loop

        ' Both streams are closed before GetResponse, because closing the request stream completes
        ' the upload whose final status is then read.
        k.Close()

        'Close Stream
        reqStream.Close()

        'Get FtpWebResponse.
        Dim Response As Net.FtpWebResponse = CType(request.GetResponse(), Net.FtpWebResponse)
        Console.WriteLine("{0}: {1}", Response.StatusCode, Response.StatusDescription)

        Response.Close()
        ' When blnPcFileNokosu is True, the local file is kept with an old extension; any earlier
        ' old file is deleted first because File.Move fails when the target exists. Otherwise the
        ' local file is deleted.
        If blnPcFileNokosu Then
            strFtpReName = strPcFolder & "\" & Left(strFileName, Len(strFileName) - 3) & "old"
            If Dir(strFtpReName) <> "" Then
                File.Delete(strFtpReName)
            End If
            File.Move(strPcFolder & "\" & strFileName, strFtpReName)
        Else
            File.Delete(strPcFolder & "\" & strFileName)
        End If

        Return ""
Err_:
        ' Closes the local file and aborts the request if they were opened; a failure before the
        ' final step leaves the local file in place.
        If k IsNot Nothing Then k.Close()
        If request IsNot Nothing Then request.Abort()
        FtpUp = "Err"

    End Function
    ''' <summary>
    ''' PcUserファイル登録
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PcUserWrite(strFileName As String) As Boolean
        ' Deleting any existing file first means the append-mode StreamWriter below starts an
        ' empty file. Errors are not handled here and reach the caller.
        If Dir(strFileName) <> "" Then
            Kill(strFileName)
        End If
        Dim sr As New System.IO.StreamWriter(strFileName, True, System.Text.Encoding.GetEncoding("shift_jis"))
        sr.WriteLine("プログラム名 = " & PgName)
        sr.WriteLine("Ver= " & VerNo)
        sr.WriteLine("ユーザーID= " & RakuUserID)
        sr.WriteLine("UserName = " & System.Environment.UserName)
        sr.WriteLine("ComputerName= " & System.Environment.MachineName)
        sr.WriteLine("書店名 = " & Shotenmei)
        sr.WriteLine("住所 = " & Jyusyo)
        sr.WriteLine("PKey = " & RakuposKey)
        sr.Close()
        Return True

    End Function
    Public Function PcUserWriteGo() As Boolean
        On Error GoTo Err_
        Dim strUpFile As String
        Dim SerialNo As String

        ' If the base-directory check fails, FtpLog becomes 0 and the function returns False
        ' without writing a file. FtpOk runs before RakuUserID is assigned below, so its MKD uses
        ' RakuUserID's earlier value.
        If FtpOk() = False Then
            SaveSetting("Rakuhonn", "License", "FtpLog", "0")
            Exit Function
        End If
        RakuposKey = GetsettingZN("POS_Key", "XXXX")

        ' Reads the serial number from the primary section, falls back to the alternate one, and
        ' copies a found value into the primary section.
        SerialNo = GetSetting("Rakuhonn", "License", "SerialNumber", "")
        If SerialNo = "" Then
            SerialNo = GetSetting("Rakuhon", "License", "SerialNumber", "")
            If SerialNo <> "" Then
                SaveSetting("Rakuhonn", "License", "SerialNumber", SerialNo)
            End If
        End If
        ' The last four characters of the serial become RakuUserID, so a serial ending in 0123
        ' gives 123; non-numeric characters make CInt fail, which jumps to Err_ and returns False.
        If SerialNo = "" Then
            RakuUserID = 0
        Else
            RakuUserID = CInt(Right(SerialNo, 4))
        End If
        ' The name is XB, the ID padded to four digits, the key, the current time to the minute
        ' and .txt; ID 7 with key XXXX starts XB0007XXXX.
        strUpFile = "XB" & String.Format("{0:0000}", RakuUserID) & RakuposKey & DateTime.Now.ToString("yyyyMMddhhmm") & ".txt"

        PcUserWrite(PgPath & "\" & strUpFile)

        ' An empty result from FtpUp records FtpLog as -1; anything else beeps and records 0.
        ' RakuUserID is passed as the FTP subfolder, and the uploaded local file is deleted
        ' because blnPcFileNokosu is False.
        If FtpUp(strUpFile, PgPath, RakuUserID, False) <> "" Then
            Beep()
            SaveSetting("Rakuhonn", "License", "FtpLog", "0")
        Else
            SaveSetting("Rakuhonn", "License", "FtpLog", "-1")
        End If
        ' SetupDate is saved whatever the upload result was.
        SaveSetting("Rakuhonn", "Nosi", "SetupDate", DateTime.Now.ToString("yyyy/MM/dd"))

        Return True
Err_:
        Return False
    End Function
    ''' <summary>
    ''' Renames a file in the per-user server folder by swapping its last three characters for
    ''' strKakucyousi; errors reach the caller.
    ''' </summary>
    Private Sub FtpFileReName(strDLfile As String, strKakucyousi As String)
        Dim strReName As String
        Dim strFullPath As Uri
        strFullPath = New Uri("ftp://ftp.files.example/data_lib/" & RakuUserID & "/" & strDLfile)
        strReName = Left(strDLfile, Len(strDLfile) - 3) & strKakucyousi
        Dim request As FtpWebRequest = DirectCast(FtpWebRequest.Create(strFullPath), FtpWebRequest)
        request.Credentials = New NetworkCredential("FTP_USER", "FTP_PASSWORD")
        request.Method = WebRequestMethods.Ftp.Rename
        request.RenameTo = strReName
        Dim Response As Net.FtpWebResponse = CType(request.GetResponse(), Net.FtpWebResponse)
        Console.WriteLine("{0}: {1}", Response.StatusCode, Response.StatusDescription)
        Response.Close()

    End Sub
    ''' <summary>
    ''' Deletes the named file in the per-user server folder with DELE; a failure surfaces to the
    ''' caller as a WebException.
    ''' </summary>
    Private Sub FtpFileDelete(strDLfile As String)

        Dim ftpReq As FtpWebRequest = CType(FtpWebRequest.Create(New Uri("ftp://ftp.files.example/data_lib/" & RakuUserID & "/" & strDLfile)), FtpWebRequest)
        ftpReq.Credentials = New NetworkCredential("FTP_USER", "FTP_PASSWORD")
        ftpReq.Method = "DELE"

        Dim ftpRes As FtpWebResponse = CType(ftpReq.GetResponse(), FtpWebResponse)

        Console.WriteLine("{0}: {1}", ftpRes.StatusCode, ftpRes.StatusDescription)

        ftpRes.Close()

    End Sub


    ''' <summary>
    ''' Returns the primary section's value when it is set. Otherwise it takes the alternate
    ''' section's value, or else strDefault, and saves that into the primary section for later
    ''' calls. An empty default is returned without being saved.
    ''' </summary>
    Public Function GetsettingZN(strKey As String, strDefault As String) As String
        Dim strF As String
        strF = GetSetting("Rakuhonn", "License", strKey, "")
        If strF = "" Then
            strF = GetSetting("Rakuhonz", "License", strKey, "")
            If strF <> "" Then
                SaveSetting("Rakuhonn", "License", strKey, strF)
                Return strF
            ElseIf strDefault <> "" Then
                SaveSetting("Rakuhonn", "License", strKey, strDefault)
                Return strDefault
            Else
                Return strDefault
            End If
        Else
            Return strF
        End If
    End Function
#End Region

End Module
