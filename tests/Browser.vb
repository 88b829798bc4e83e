Imports MySql.Data.MySqlClient

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Drives the pages over HTTP as a browser does: signs in through the stand-in, follows redirects,
''' posts the form back with its hidden state and an event target.</summary>
Public Class Browser
    Public Const Root As String = "http://127.0.0.1:8080/"
    Public Const Page As String = "Inventory/AddReduceStockAndCost_New.aspx"
    Private ReadOnly client As HttpClient
    Public Html As String
    Public Url As String

    Public Sub New()
        client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
        client.DefaultRequestHeaders.UserAgent.ParseAdd("Mozilla/5.0 (X11; Linux x86_64) AppleWebKit/537.36 Chrome/120.0 Safari/537.36")
    End Sub

    Public Shared Function SignIn(ByVal staffID As Integer, Optional ByVal langID As Integer = 1, Optional ByVal invenID As Integer = 1) As Browser
        Dim browser As New Browser
        browser.Open("signin.axd?StaffID=" & staffID & "&StaffRoleID=" & staffID & "&LangID=" & langID & "&InvenID=" & invenID)
        Return browser
    End Function

    ''' <summary>Signs in, creates a document and saves it with a note: the page at Action=2.</summary>
    Public Shared Function SavedDocument(ByVal staffID As Integer, Optional ByVal invenID As Integer = 1) As Browser
        Dim browser As Browser = SignIn(staffID, 1, invenID)
        browser.Click("btnCreateDocument")
        browser.Click("btnSave", "txtNote", "a note")
        Return browser
    End Function

    Public Sub Open(ByVal path As String)
        Read(client.GetAsync(If(path.StartsWith("http"), path, Root & path)).Result)
    End Sub

    ''' <summary>Posts the form back as a click on the control (its UniqueID), with the given field values.</summary>
    Public Sub Click(ByVal target As String, ParamArray ByVal fieldValues() As String)
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim name As String = Attribute(input.Value, "name")
            If name IsNot Nothing AndAlso Not input.Value.Contains("type=""checkbox""") Then form(name) = If(Attribute(input.Value, "value"), "")
        Next
        For Each list As Match In Regex.Matches(Html, "<select name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim selected As Match = Regex.Match(list.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not selected.Success Then selected = Regex.Match(list.Groups(2).Value, "<option value=""([^""]*)""")
            If selected.Success Then form(list.Groups(1).Value) = WebUtility.HtmlDecode(selected.Groups(1).Value)
        Next
        form("__EVENTTARGET") = target
        Dim pairs As New List(Of KeyValuePair(Of String, String))(form)
        For i = 0 To fieldValues.Length - 1 Step 2
            Dim name As String = fieldValues(i)
            pairs.RemoveAll(Function(p) p.Key = name)
        Next
        For i = 0 To fieldValues.Length - 1 Step 2
            pairs.Add(New KeyValuePair(Of String, String)(fieldValues(i), fieldValues(i + 1)))
        Next
        Read(client.PostAsync(Url, New FormUrlEncodedContent(pairs)).Result)
    End Sub

    Private Sub Read(ByVal response As HttpResponseMessage)
        Url = response.RequestMessage.RequestUri.ToString
        Html = response.Content.ReadAsStringAsync().Result
        Assert.True(response.IsSuccessStatusCode, Html)
    End Sub

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        Dim found As Match = Regex.Match(tag, " " & name & "=""([^""]*)""")
        Return If(found.Success, WebUtility.HtmlDecode(found.Groups(1).Value), Nothing)
    End Function

    ''' <summary>The value of the input with this name.</summary>
    Public Function Field(ByVal name As String) As String
        Return Attribute(Regex.Match(Html, "<input[^>]*name=""" & name & """[^>]*>").Value, "value")
    End Function

    ''' <summary>The text of the element with this id, up to its first closing tag.</summary>
    Public Function Text(ByVal id As String) As String
        Return Regex.Replace(Regex.Match(Html, " id=""" & id & """[^>]*>(.*?)</(span|button)>").Groups(1).Value, "<[^>]*>", "").Trim
    End Function

    ''' <summary>The opening tag of the element with this id.</summary>
    Public Function Tag(ByVal id As String) As String
        Return Regex.Match(Html, "<[a-z]+ [^>]*id=""" & id & """[^>]*>").Value
    End Function

    ''' <summary>The list with this name, as rendered.</summary>
    Public Function Options(ByVal name As String) As String
        Return Regex.Match(Html, "<select name=""" & name & """.*?</select>", RegexOptions.Singleline).Value
    End Function

    Public Function Query(ByVal name As String) As String
        Return Regex.Match(Url, "[?&]" & name & "=([^&]*)").Groups(1).Value
    End Function

    ''' <summary>Reads MariaDB to check a result.</summary>
    Public Shared Function Scalar(ByVal sql As String, ParamArray ByVal values() As Object) As Object
        Using cnn As New MySqlConnection("Server=127.0.0.1;Port=3306;Database=inventory;Uid=inventory;Pwd=inventory;SslMode=None")
            cnn.Open()
            Dim cmd As New MySqlCommand(sql, cnn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function
End Class
