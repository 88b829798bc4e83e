''' <summary>The document's life: open, create, save, change the inventory, approve without lines, cancel.</summary>
Public Class DocumentTests
    ''' <summary>
    ''' Reads the stored status of the document held in the page's hdfDocumentID field; the tests
    ''' below expect 0 after create, 1 after save and 99 after cancel.
    ''' </summary>
    Private Shared Function Status(ByVal browser As Browser) As Integer
        Return CInt(Browser.Scalar("SELECT DocumentStatus FROM document WHERE DocumentID = @p0", browser.Field("hdfDocumentID")))
    End Function

    <Fact>
    Public Sub Open_ShowsTheLanguageTodayAndTheInventories()
        Dim english As Browser = Browser.SignIn(1)
        Assert.Contains(Browser.Page & "?", english.Url)
        Assert.Equal("Create Document", english.Text("btnCreateDocument"))
        Assert.DoesNotContain("disabled", english.Tag("btnCreateDocument"))
        Assert.Equal("Status", english.Text("lb1"))
        ' The date lists default to today's day and year.
        Assert.Contains("<option selected=""selected"" value=""" & Now.Day & """>", english.Options("RdoDocs_DdlDay"))
        Assert.Contains("<option selected=""selected"" value=""" & Now.Year & """>" & Now.Year & "<", english.Options("RdoDocs_DdlYear"))
        Assert.Contains(">Kitchen<", english.Options("ddlInv"))
        ' ddlToInv lists the inventories other than the one chosen in ddlInv: with InvenID 1 it
        ' holds Kitchen but not Main Store.
        Assert.Contains(">Kitchen<", english.Options("ddlToInv"))
        Assert.DoesNotContain(">Main Store<", english.Options("ddlToInv"))

        ' LangID 2 takes the page texts from the other language attributes; its year list shows
        ' each year value with a text 543 higher, and its month list uses month names in that
        ' language.
        Dim thai As Browser = Browser.SignIn(1, 2)
        Assert.Equal("สร้างเอกสาร", thai.Text("btnCreateDocument"))
        Assert.Equal("สถานะ", thai.Text("lb1"))
        Assert.Contains("value=""" & Now.Year & """>" & (Now.Year + 543) & "<", thai.Options("RdoDocs_DdlYear"))
        Assert.Contains("<option value=""1"">มกราคม</option>", thai.Options("RdoDues_DdlMonth"))
    End Sub

    <Fact>
    Public Sub Open_NotSignedInOrWithoutStaff_GoesToSignIn()
        Dim stranger As New Browser
        ' Without the Forms cookie, even a full query string ends on the sign-in form.
        stranger.Open(Browser.Page & "?LangID=1&StaffID=1&StaffRoleID=1&InvenID=1")
        Assert.StartsWith(Browser.Root & "signin.axd", stranger.Url)

        Dim manager As Browser = Browser.SignIn(1)
        ' Signed in but with StaffID missing from the query, the page sends the browser back to
        ' sign-in.
        manager.Open(Browser.Page & "?LangID=1&StaffRoleID=1&InvenID=1")
        Assert.StartsWith(Browser.Root & "signin.axd", manager.Url)
        ' After that visit without StaffID, the test expects even a full query string to end on
        ' sign-in again.
        manager.Open(Browser.Page & "?LangID=1&StaffID=1&StaffRoleID=1&InvenID=1")
        Assert.StartsWith(Browser.Root & "signin.axd", manager.Url)
    End Sub

    <Fact>
    Public Sub CreateDocument_NumbersANewWorkingDocument()
        Dim manager As Browser = Browser.SignIn(1)
        manager.Click("btnCreateDocument")
        Assert.Equal("1", manager.Query("Action"))
        Assert.Equal("Working", manager.Text("lbDocumentStatus"))
        ' The document number is "AJ" and the DocumentID padded to six digits, e.g. DocumentID 42
        ' gives AJ000042.
        Assert.Equal("AJ" & CInt(manager.Query("DocumentID")).ToString("000000"), manager.Text("lbDocumentNumber"))
        Assert.Equal(0, Status(manager))
    End Sub

    <Fact>
    Public Sub Save_WithANote_SavesAndShowsTheLineRow()
        Dim manager As Browser = Browser.SavedDocument(1)
        Assert.Equal("2", manager.Query("Action"))
        Assert.Equal("Saved", manager.Text("lbDocumentStatus"))
        ' Once the document is saved, the row for entering lines is no longer hidden.
        Assert.DoesNotContain("display:none", manager.Tag("trEdit"))
        Assert.Equal(1, Status(manager))
        Assert.Equal("a note", CStr(Browser.Scalar("SELECT DocumentNote FROM document WHERE DocumentID = @p0", manager.Field("hdfDocumentID"))))
    End Sub

    <Fact>
    Public Sub Save_OnlySaveValidatesTheNote()
        Dim manager As Browser = Browser.SignIn(1)
        manager.Click("btnCreateDocument")
        ' The note's validator belongs to the "Save" validation group, so btnSave validates it on
        ' the client while btnSaveMaterial posts back without that validation call.
        Assert.Contains("RequiredFieldValidator2.controltovalidate = ""txtNote"";" & vbLf & "RequiredFieldValidator2.errormessage = ""*"";" & vbLf &
                        "RequiredFieldValidator2.validationGroup = ""Save"";", manager.Html)
        Assert.Contains("&quot;Save&quot;)", manager.Tag("btnSave"))
        Assert.DoesNotContain("WebForm_DoPostback", manager.Tag("btnSaveMaterial"))
    End Sub

    <Fact>
    Public Sub ChangeInventory_ToInventoryListFollows()
        Dim manager As Browser = Browser.SignIn(1)
        manager.Click("btnCreateDocument")
        ' Posting ddlInv as the event target with value 2 rebuilds ddlToInv, which then holds Main
        ' Store and leaves out Kitchen.
        manager.Click("ddlInv", "ddlInv", "2")
        Assert.Contains(">Main Store<", manager.Options("ddlToInv"))
        Assert.DoesNotContain(">Kitchen<", manager.Options("ddlToInv"))
    End Sub

    <Fact>
    Public Sub CancelDocument_OnASavedDocument_Cancels()
        Dim manager As Browser = Browser.SavedDocument(1)
        manager.Click("btnCancelDocment")
        Assert.Equal("Cancelled", manager.Text("lbDocumentStatus"))
        Assert.Equal(99, Status(manager))
    End Sub

    <Fact>
    Public Sub Rights_TheClerkCreatesButNeitherApprovesNorCancels()
        ' Staff 2 also gets role 2 from SignIn; it can create and save a document, but approve and
        ' cancel render disabled, while for staff 1 approve stays enabled.
        Dim clerk As Browser = Browser.SignIn(2)
        Assert.DoesNotContain("disabled", clerk.Tag("btnCreateDocument"))
        clerk.Click("btnCreateDocument")
        clerk.Click("btnSave", "txtNote", "a note")
        Assert.Contains("disabled=""disabled""", clerk.Tag("btnAppove"))
        Assert.Contains("disabled=""disabled""", clerk.Tag("btnCancelDocment"))
        Assert.DoesNotContain("disabled", Browser.SavedDocument(1).Tag("btnAppove"))
    End Sub

    <Fact>
    Public Sub Approve_WithoutLines_AlertsTheLanguageFileMessage()
        Dim manager As Browser = Browser.SavedDocument(1)
        manager.Click("btnAppove")
        ' Approving a document without lines shows the alert text from the language file and
        ' leaves the status at 1.
        Assert.Contains("alert('There is no material in this document');", manager.Html)
        Assert.Equal(1, Status(manager))
    End Sub

    <Fact>
    Public Sub Open_AgainAfterLeavingAWorkingDocument_ShowsItCancelled()
        Dim manager As Browser = Browser.SignIn(1)
        manager.Click("btnCreateDocument")
        Dim number As String = manager.Text("lbDocumentNumber")
        ' Reopening the page from a working document shows that same document, now stored as
        ' cancelled with status 99.
        manager.Open(Browser.Page & "?LangID=1&StaffID=1&StaffRoleID=1&InvenID=1")
        Assert.Equal(number, manager.Text("lbDocumentNumber"))
        Assert.Equal("Cancelled", manager.Text("lbDocumentStatus"))
        Assert.Equal(99, Status(manager))
    End Sub
End Class
