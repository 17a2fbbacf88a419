Imports System.IO
Imports System.Web
Imports System.Web.Services

Public Class CVUpload : Implements System.Web.IHttpHandler

    Public ReadOnly Property IsReusable() As Boolean Implements System.Web.IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property


    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

        ' The uniqueID query value must be present and numeric, because CInt throws on anything
        ' else.
        Dim uniqueID As Integer = CInt(context.Request.QueryString("uniqueID").ToString())

        Dim file As FileUploadDTO = New FileUploadDTO()

        file.UniqueID = uniqueID

        ' Only the first posted file is read. With no files, nothing is saved and the response has
        ' no body.
        If (context.Request.Files.Count > 0) Then

            file.FileName = context.Request.Files(0).FileName
            file.MIMEType = context.Request.Files(0).ContentType

            ' The whole upload is copied into memory so the DTO can hold it as one byte array.
            Using dataStream As New MemoryStream()
                context.Request.Files(0).InputStream.CopyTo(dataStream)
                file.Data = dataStream.ToArray()
            End Using

            Dim svc As Services.WebCVService = New Services.WebCVService()

            svc.Save(file)

            context.Response.ContentType = "application/json"
            ' The three-character string "success", including its quotes, is a valid JSON string
            ' literal to match the JSON content type.
            context.Response.Write("""success""")
            context.Response.Flush()

        End If

    End Sub

End Class
