Imports System.IO
Imports System.Web

Public Class CVDownload : Implements System.Web.IHttpHandler

    Public ReadOnly Property IsReusable() As Boolean Implements System.Web.IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' IsReusable returns True, so ASP.NET may reuse one instance across requests; this works
    ''' because every object ProcessRequest uses is a local variable.
    ''' </summary>
    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

        Dim webService = New Services.WebCVService()
        Dim personService = New Identity.Services.IdentityPersonService()
        Dim fileBytes As Byte()
        Dim person As Identity.IdentityPerson

        ' A missing query key returns Nothing, and VB string comparison treats Nothing as equal to
        ' "", so an absent uniqueID and a blank one both fall through to the fac check.
        If context.Request.QueryString("uniqueID") <> "" Then
            ' Convert.ToInt32 throws a FormatException when uniqueID is not numeric, so the
            ' request fails before any lookup runs.
            Dim uniqueID As Integer = Convert.ToInt32(context.Request.QueryString("uniqueID"))
            fileBytes = webService.GetCV(uniqueID)
            person = personService.GetPerson(uniqueID)
        ElseIf context.Request.QueryString("fac") <> "" Then
            person = personService.GetPerson(context.Request.QueryString("fac"))
            fileBytes = webService.GetCV(person.UserID)
        Else
            Throw New ArgumentNullException("uniqueID or fac must be specified")
        End If


        ' The display name becomes the download name: "Smith, John A." turns into
        ' "Smith,_John_A.", then "Smith_John_A." and finally "Smith_John_A".
        Dim filename As String = person.DisplayName.Replace(" ", "_").Replace(",", "").Replace(".", "")

        context.Response.Clear()
        ' The octet-stream type and the attachment disposition make the browser save the file. The
        ' .pdf extension is always added, whatever type the stored bytes are.
        context.Response.ContentType = "application/octet-stream"
        context.Response.AddHeader("Content-Disposition", "attachment;filename=""" & filename & ".pdf""")
        context.Response.OutputStream.Write(fileBytes, 0, fileBytes.Length)
        context.Response.Flush()
        context.Response.Close()

    End Sub

End Class
