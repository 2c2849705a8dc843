Imports System.IO
Imports System.Text
Imports Xunit

Public Class FtpTests
    ''' <summary>
    ''' Server and remote path come from settings, falling back to a local server and /upload/ when
    ''' unset. Every call logs in as anonymous with an empty password.
    ''' </summary>
    Private ReadOnly server As String = Db.Setting("INVENTORY_FTP_SERVER", "ftp://127.0.0.1")
    Private ReadOnly ftpPath As String = Db.Setting("INVENTORY_FTP_PATH", "/upload/")
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own temp folder. The
    ''' trailing slash matters because the folder and file name are joined by plain concatenation.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) & "/"

    Public Sub New()
        Directory.CreateDirectory(folder)
    End Sub

    <Fact>
    Public Sub UploadSizeDownloadAndDelete()
        ' A text file that is not UTF-8 travels byte for byte.
        Dim content As Byte() = Encoding.GetEncoding(874).GetBytes("S01" & vbTab & "ข้าว" & vbTab & "5")
        File.WriteAllBytes(folder & "count.txt", content)
        Dim message As String = ""
        Assert.True(Documents.Document_GetFileFromFTP(server, ftpPath, "anonymous", "", "count.txt", folder, Documents.FTPOption.UploadFile, message), message)
        ' The size the server reports must equal the byte count written, which shows the upload
        ' did not alter any bytes.
        Assert.Equal(CLng(content.Length), Documents.Document_GetFileSizeFromFTP(server, ftpPath, "anonymous", "", "count.txt", folder))
        ' Deleting the local copy makes the next download the only source of the file that is then
        ' compared.
        File.Delete(folder & "count.txt")
        Assert.True(Documents.Document_GetFileFromFTP(server, ftpPath, "anonymous", "", "count.txt", folder, Documents.FTPOption.DownloadFile, message), message)
        Assert.Equal(content, File.ReadAllBytes(folder & "count.txt"))
        Assert.True(Documents.Document_GetFileFromFTP(server, ftpPath, "anonymous", "", "count.txt", folder, Documents.FTPOption.DeleteFile, message), message)
        ' After the remote delete, a download must fail, and message carries the server's 550
        ' reply (file unavailable).
        Assert.False(Documents.Document_GetFileFromFTP(server, ftpPath, "anonymous", "", "count.txt", folder, Documents.FTPOption.DownloadFile, message))
        Assert.Contains("550", message)
    End Sub

    <Fact>
    Public Sub ThaiTextTravelsInCodePage874()
        Dim thai As Encoding = Encoding.GetEncoding(874)
        File.WriteAllText(folder & "thai.txt", "ข้าวสาร" & vbTab & "กก", thai)
        Dim message As String = ""
        Assert.True(Documents.Document_GetFileFromFTPSysaria(server, ftpPath, "anonymous", "", "thai.txt", folder, Documents.FTPOption.UploadFile, message), message)
        ' Code page 874 stores each Thai character in one byte, so seven letters, a tab and two
        ' letters make 10 bytes.
        Assert.Equal(10L, Documents.Document_GetFileSizeFromFTP(server, ftpPath, "anonymous", "", "thai.txt", folder))
        File.Delete(folder & "thai.txt")
        Assert.True(Documents.Document_GetFileFromFTPSysaria(server, ftpPath, "anonymous", "", "thai.txt", folder, Documents.FTPOption.DownloadFile, message), message)
        ' This is the same cycle as above, through the Sysaria variant. The text read back must
        ' decode with code page 874 to the original string.
        Assert.Equal("ข้าวสาร" & vbTab & "กก", File.ReadAllText(folder & "thai.txt", thai))
        Assert.True(Documents.Document_GetFileFromFTPSysaria(server, ftpPath, "anonymous", "", "thai.txt", folder, Documents.FTPOption.DeleteFile, message), message)
        Assert.False(Documents.Document_GetFileFromFTPSysaria(server, ftpPath, "anonymous", "", "thai.txt", folder, Documents.FTPOption.DownloadFile, message))
    End Sub

End Class
