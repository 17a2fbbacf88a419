Imports System.IO
Imports System.Net

''' <summary>
''' Both CV handlers run inside a live WebHost against the test database and are addressed through
''' user 7.
''' </summary>
Public Class WebHandlerTests
    Inherits DatabaseTest

    ''' <summary>
    ''' The bytes include 0 and 255, so the upload and download must pass binary data through
    ''' unchanged.
    ''' </summary>
    Private ReadOnly m_cv As Byte() = {37, 80, 68, 70, 45, 49, 46, 52, 0, 1, 2, 255}

    Public Sub New()
        ' The display name "Doe, Jane Q." is what the download turns into the file name
        ' Doe_Jane_Q.pdf.
        Exec("INSERT INTO [AD.users] (userID, sAMAccountName, lastName, displayName) VALUES (7, 'jdoe', 'Doe', 'Doe, Jane Q.')")
    End Sub

    <Fact> Public Sub UploadStoresTheFileAsTheCVAndDownloadSendsItBack()
        Dim file As String = Path.Combine(Root, "cv.pdf")
        IO.File.WriteAllBytes(file, m_cv)
        Using host As New WebHost(Root), client As New WebClient()
            Dim answer As Byte() = client.UploadFile(host.BaseAddress & "CVUpload.ashx?uniqueID=7", file)
            Assert.Equal("""success""", Text.Encoding.UTF8.GetString(answer))
            Assert.StartsWith("application/json", client.ResponseHeaders("Content-Type"))
            Assert.Equal(m_cv, New Services.WebCVService().GetCV(7))

            ' The download finds the person either by uniqueID or by account name through fac, and
            ' each way gives the same bytes and file name.
            For Each query As String In {"uniqueID=7", "fac=jdoe"}
                Assert.Equal(m_cv, client.DownloadData(host.BaseAddress & "CVDownload.ashx?" & query))
                Assert.Equal("attachment;filename=""Doe_Jane_Q.pdf""", client.ResponseHeaders("Content-Disposition"))
            Next
        End Using
    End Sub

    <Fact> Public Sub UploadWithoutAFileStoresNothingAndDownloadWithoutAPersonFails()
        Using host As New WebHost(Root), client As New WebClient()
            client.UploadString(host.BaseAddress & "CVUpload.ashx?uniqueID=7", "")
            ' An upload posted with no file writes no WIP.profiles row, so the scalar query
            ' returns Nothing.
            Assert.Null(Exec("SELECT userID FROM [WIP.profiles]"))

            ' With no query string the handler fails with status 500, which WebClient raises as a
            ' WebException.
            Dim failure As WebException = Assert.Throws(Of WebException)(Function() client.DownloadData(host.BaseAddress & "CVDownload.ashx"))
            Assert.Equal(HttpStatusCode.InternalServerError, CType(failure.Response, HttpWebResponse).StatusCode)
        End Using
    End Sub
End Class
