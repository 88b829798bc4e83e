' Stand-in for the back office's sign-in service, which is not part of this project: no password is asked.
' GET signin.axd shows a small form; with StaffID, StaffRoleID, LangID and InvenID it sets the Forms cookie
' and opens the stock and cost adjustment page with them.
Public Class SignIn
    Implements IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim names As String() = {"StaffID", "StaffRoleID", "LangID", "InvenID"}
        If String.IsNullOrEmpty(context.Request("StaffID")) Then
            context.Response.ContentType = "text/html"
            context.Response.Write("<html><body><h3>Sign in</h3><form method=""get"" action=""signin.axd"">")
            For Each name In names
                context.Response.Write(name & " <input name=""" & name & """ value=""1""><br>")
            Next
            context.Response.Write("<button type=""submit"">Sign in</button></form></body></html>")
            Return
        End If
        FormsAuthentication.SetAuthCookie(context.Request("StaffID"), False)
        Dim query As New List(Of String)
        For Each name In names
            query.Add(name & "=" & HttpUtility.UrlEncode(context.Request(name)))
        Next
        context.Response.Redirect("Inventory/AddReduceStockAndCost_New.aspx?" & String.Join("&", query))
    End Sub
End Class
