Imports System.Configuration
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports POSInventoryPOROModule
Imports pRoMiSeLanguage
Imports ClsWebInventory

Partial Class Inventory_AddReduceStockAndCost_New
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Tells the refresh helpers which input caused the refresh. ShowReport, SetMaterialInControl
    ''' and UnitName read it to choose the control that gets focus. ShowReport also reads it to
    ''' decide whether the edit row's unit price comes from the price textbox or from the stored
    ''' line. Initail (-1) marks a first render that no user input caused.
    ''' </summary>
    Enum FocusControl
        Initail = -1
        Code = 0
        Amount = 1
        Price = 2
        Unit = 3
        Discount = 4
        isDiscount = 5
        VAT = 6
    End Enum

    ''' <summary>
    ''' The helper and the connection it opens in Page_Load are shared by every database call on the
    ''' page. Page_Unload closes the connection at the end of the request.
    ''' </summary>
    Dim objDB As New CDBUtil
    Dim objCnn As New MySqlConnection
    ''' <summary>
    ''' Holds the document currently on screen. LoadNewDocument, CheckDocument and CreateNewDocument
    ''' refill it through objInv, and ShowReport and DisableButton render from it, so one of those
    ''' loaders must run before rendering.
    ''' </summary>
    Dim docData As Document_Data
    Dim xUtilsFunc As New UtilityFunction
    Dim formatObject As New FormatClass
    ''' <summary>
    ''' Assigning Nothing to a Decimal gives 0D, so this is a zero amount that is only formatted
    ''' into txtAmount when a material code finds no match.
    ''' </summary>
    Dim Zero As Decimal = Nothing

    ''' <summary>
    ''' Built once per request in Page_Load from the connection, staff, inventory and language.
    ''' Every document, line and inventory list operation goes through it, so nothing that uses it
    ''' can run before Page_Load.
    ''' </summary>
    Dim objInv As POSInventoryPOROModule.POSInventoryPOROModule
    ''' <summary>
    ''' Page_Load replaces this with en-US. Every "###0.00" format on the page uses it, so amounts
    ''' and prices always use a "." decimal separator, whatever the server culture is.
    ''' </summary>
    Dim InvC As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' Comes from the InvenID query value. A value of 1 sets headHQOrBranch to 0. It is also the
    ''' fallback inventory when ddlInv reports -1.
    ''' </summary>
    Dim InvId As Integer = 1
    Dim toInvID As Integer = 0


    ''' <summary>
    ''' These defaults are only placeholders, because Page_Load overwrites all three from the query
    ''' string and redirects to logout if any of them is missing or not numeric.
    ''' </summary>
    Dim langID As Integer = 2
    Dim staffID As Integer = 2
    Dim staffRoleID As Integer = 2

    ''' <summary>
    ''' Year window handed to DropDownListDate.Year. Page_Init fills it from the StartYearInCombo
    ''' and EndYearInCombo app settings, and uses 5 when a setting is missing or not numeric.
    ''' </summary>
    Dim startYearInCombo As Integer
    Dim endYearInCombo As Integer
    ''' <summary>
    ''' Reused by SetLanguage for each block of texts. Entries are read by fixed position, so the
    ''' order in the language XML decides which text lands on which control.
    ''' </summary>
    Dim ListLangData As New List(Of Language_Data)
    ''' <summary>
    ''' Query-string tail appended to every redirect and popup URL, so the next request carries the
    ''' same language, staff, role, document types, inventory and HQ/branch flag.
    ''' </summary>
    Dim pms_url As String = ""
    ''' <summary>
    ''' Texts for the browser confirm dialogs that DisableButton wires to the buttons.
    ''' msgCheckMaterial is the alert shown when an empty document is approved. SetLanguage fills
    ''' them all.
    ''' </summary>
    Dim msgSave As String = ""
    Dim msgApprove As String = ""
    Dim msgCancel As String = ""
    Dim msgDelete As String = ""
    Dim msgCheckMaterial As String = ""

    ''*************** Request Query  **************
    Dim DocumentTypeID As Integer = 50
    ''' <summary>
    ''' Sent along in pms_url. Page_Load compares it with 1002 to choose a different page title.
    ''' </summary>
    Dim RequestDocumentTypeID As Integer = 17
    ''' <summary>
    ''' Set to 0 when InvenID is 1 and to 1 otherwise, then appended to pms_url for the pages opened
    ''' from here.
    ''' </summary>
    Dim headHQOrBranch As Integer = 0
    ''' <summary>
    ''' Gates btnSearchMaterial: the material search popup opens only while this is True.
    ''' </summary>
    Dim checkConHQ As Boolean = True
    Dim IPServer As String = ""
    Dim DBName As String = ""
    ''' <summary>
    ''' Reloaded from Shops.GetPropertyValue on every Page_Load.
    ''' </summary>
    Dim ReceiveSetting As New PropertyValue_Data

    ''' <summary>
    ''' Runs before Page_Load, so the year window is ready when the date dropdowns are built.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        If IsNumeric(ConfigurationManager.AppSettings("StartYearInCombo")) Then
            startYearInCombo = CInt(ConfigurationManager.AppSettings("StartYearInCombo"))
        Else
            startYearInCombo = 5
        End If
        If IsNumeric(ConfigurationManager.AppSettings("EndYearInCombo")) Then
            endYearInCombo = CInt(ConfigurationManager.AppSettings("EndYearInCombo"))
        Else
            endYearInCombo = 5
        End If
    End Sub

    ''' <summary>
    ''' Each request authenticates, opens the connection, reads the IDs, builds objInv and applies
    ''' texts. Only the first GET then routes by Action. No Action falls back to the staff member's
    ''' working document. Action 1 loads a document picked in the search page, and Action 2 loads a
    ''' document for line editing. Action 3 with ModeEdit loads a single line for editing. Action 4
    ''' creates a document and redirects to Action 2. Postbacks skip the routing and leave the work
    ''' to the event handlers.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

        If User.Identity.IsAuthenticated Then
            Documents.ClickOnceButton(Me.Page, btnSaveMaterial)

            Dim errorMessage As String

            ''************ Connect Database *************
            objCnn = objDB.EstablishConnection

            ''************ Get Request querystring *************
            If Not Request.QueryString("LangID") Is Nothing And IsNumeric(Request.QueryString("LangID")) Then
                langID = CInt(Request.QueryString("LangID"))
            Else
                ' Response.Redirect ends the response by default, so the page does not go on with
                ' the placeholder IDs.
                Response.Redirect("../logout.aspx")
            End If
            If Not Request.QueryString("StaffID") Is Nothing And IsNumeric(Request.QueryString("StaffID")) Then
                staffID = CInt(Request.QueryString("StaffID"))
            Else
                Response.Redirect("../logout.aspx")
            End If
            If Not Request.QueryString("StaffRoleID") Is Nothing And IsNumeric(Request.QueryString("StaffRoleID")) Then
                staffRoleID = CInt(Request.QueryString("StaffRoleID"))
            Else
                Response.Redirect("../logout.aspx")
            End If

            errorMessage = ""
            ''********** Get Receive Stock Setting ************
            Dim lstInventoryView As New List(Of Shop_Data)
            Shops.InventoryDefault(objDB, objCnn, staffRoleID, lstInventoryView, errorMessage)

            ' CInt turns a missing InvenID into 0. The comparison on the next line then treats
            ' anything other than 1 as a branch, with headHQOrBranch 1.
            InvId = CInt(Request.QueryString("InvenID"))
            If Request.QueryString("InvenID") = 1 Then
                headHQOrBranch = 0
            Else
                headHQOrBranch = 1
            End If

            ReceiveSetting = Shops.GetPropertyValue(objDB, objCnn)

            ' Gives the render helpers an empty document object even when no load succeeds later
            ' in the request.
            docData = New Document_Data

            ' Built only after langID, staffID and InvId have been read, because the module keeps
            ' them for its permission checks and lookups.
            objInv = New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, staffID, InvId, langID)
            xHeader.Style.Add("display", "none")
            ' For example, LangID 2, StaffID 5, StaffRoleID 3 and InvenID 1 give
            ' "&LangID=2&StaffID=5&StaffRoleID=3&DocumentTypeID=50&RequestDocumentTypeID=17&InvenID=1&headHQOrBranch=0".
            pms_url = "&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & _
            "&DocumentTypeID=" & DocumentTypeID & "&RequestDocumentTypeID=" & RequestDocumentTypeID & "&InvenID=" & Request.QueryString("InvenID")

            pms_url = pms_url & "&headHQOrBranch=" & headHQOrBranch

            ' Must run before DisableButton, because the confirm texts that DisableButton puts
            ' into the onclick handlers come from here.
            SetLanguage()
            ' Fills formatObject; ShowReport uses its MaterialQtyFormat for the zero amount shown
            ' when no material is found.
            xUtilsFunc.FormatParam(formatObject, langID, objCnn)
            InvC = New System.Globalization.CultureInfo("en-US")

            ' On a first GET, ShowYear, ShowMonth and ShowDay given today's values leave each
            ' document-date list with just the matching entry. The due-date lists get every entry
            ' and start on -1. ShowDueDay also rebuilds ddlInv, and ShopInfo then rebuilds it
            ' again for this document type.
            If Not Page.IsPostBack Then
                ShowYear(Now.Year)
                RdoDocs_DdlYear.SelectedValue = Now.Year
                ShowDueYear()
                RdoDues_DdlYear.SelectedValue = -1
                ShowMonth(Now.Month)
                RdoDocs_DdlMonth.SelectedValue = Now.Month
                ShowDueMonth()
                RdoDues_DdlMonth.SelectedValue = -1
                ShowDay(Now.Day)
                RdoDocs_DdlDay.SelectedValue = Now.Day
                ShowDueDay()
                RdoDues_DdlDay.SelectedValue = -1

                ' ShopInfo fills ddlInv and selects InvId in both branches.
                If InvId = 1 Then
                    ShopInfo(0)
                Else
                    ShopInfo(InvId)
                End If
                ddlInv.SelectedValue = InvId
                ' For Action 2 the destination list is built from the loaded document's shop.
                ' Otherwise it is built from the page's own inventory.
                If Not Request.QueryString("Action") Is Nothing Then
                    If Request.QueryString("Action") = 2 Then
                        ToShopInfo(0, Request.QueryString("DocumentShopID"))
                    Else
                        ToShopInfo(0, InvId)
                    End If
                Else
                    ToShopInfo(0, InvId)
                End If

                If Not Request.QueryString("Action") Is Nothing Then
                    ''*********** Check LoadDocument ***********
                    If IsNumeric(Request.QueryString("Action")) Then
                        If Request.QueryString("Action") = 1 Then
                            ''*********** Check Search Document From SearchDocument Page **************
                            If Request.QueryString("DocumentID") > 0 Then
                                If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), _
                                                   Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), errorMessage) Then
                                    DisableButton(docData)
                                    ShowReport(docData, FocusControl.Initail)
                                Else
                                    ' When the requested document cannot be loaded, the page shows
                                    ' the staff member's working document instead, so it never
                                    ' renders without one.
                                    CheckDocument(staffID, errorMessage, False, docData)

                                    DisableButton(docData)
                                    ShowReport(docData, FocusControl.Initail)
                                End If
                            Else
                                ''*********** Check Document ***********
                                CheckDocument(staffID, errorMessage, False, docData)

                                DisableButton(docData)
                                ShowReport(docData, FocusControl.Initail)
                            End If
                        ElseIf Request.QueryString("Action") = 2 Then
                            If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), _
                                                Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), errorMessage) Then
                                DisableButton(docData)
                                ShowReport(docData, FocusControl.Initail)
                                ' In Action 2 the cursor is placed in the material code box, ready
                                ' to add a line, unless a line is being edited.
                                If Not Request.QueryString("ModeEdit") Is Nothing Then
                                Else
                                    txtCode.Focus()
                                End If
                            Else
                                msgResponse.Text = errorMessage
                                CheckDocument(staffID, errorMessage, False, docData)
                                DisableButton(docData)
                                ShowReport(docData, FocusControl.Initail)
                            End If
                        ElseIf Request.QueryString("Action") = 3 Then
                            ' Action 3 does nothing here without ModeEdit. With it, the document
                            ' is loaded without old-document IDs, and ShowReport picks out the
                            ' line given by DocDetailID.
                            If Not Request.QueryString("ModeEdit") Is Nothing Then
                                If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), _
                                                   0, 0, errorMessage) Then
                                    DisableButton(docData)
                                    ShowReport(docData, FocusControl.Initail)
                                Else
                                    msgResponse.Text = errorMessage
                                    CheckDocument(staffID, errorMessage, False, docData)
                                    DisableButton(docData)
                                    ShowReport(docData, FocusControl.Initail)
                                End If
                            End If
                        ElseIf Request.QueryString("Action") = 4 Then
                            ' On success CreateNewDocument has already stored the new IDs in the
                            ' hidden fields. The redirect to Action 2 reloads the page through the
                            ' normal edit path, so the new document is rendered by the same code
                            ' as any other.
                            If CreateNewDocument(Request.QueryString("DocumentID"), Request.QueryString("DocumentShopID"), _
                                                 Request.QueryString("DocumentStatus"), Request.QueryString("RefDocumentShopID"), errorMessage) Then

                                Response.Redirect("AddReduceStockAndCost_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                            Else
                                msgResponse.Text = errorMessage
                                CheckDocument(staffID, errorMessage, False, docData)
                                DisableButton(docData)
                                ShowReport(docData, FocusControl.Initail)
                            End If
                        End If

                    End If
                Else
                    CheckDocument(staffID, errorMessage, False, docData)
                    DisableButton(docData)
                    ShowReport(docData, FocusControl.Initail)

                End If
            End If

            ' Overrides the title that SetLanguage set, for the 1002 request type.
            If RequestDocumentTypeID = 1002 Then
                lt.Text = "เอกสารโอนเบเกอรี"
            End If

        Else
            Response.Redirect("../logout.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Reads text blocks 1, 2, 3 and 5 of screen 10004 from Resources\Language02.xml and assigns
    ''' entries by position. Any exception, such as a missing file or a block with too few entries,
    ''' is swallowed. The controls after the failing point then keep their markup text, and the
    ''' confirm messages stay empty.
    ''' </summary>
    Sub SetLanguage()
        Try
            Dim ErrItemID As Integer = 0
            Dim xLang As String = "Language02.xml"
            Dim xpath As String = Request.PhysicalApplicationPath
            xpath = xpath & "\Resources\"
            xpath = xpath & xLang
            ' Block 1 holds the button captions in a fixed order: create, search, save, approve,
            ' cancel, print, then save line, cancel line and delete.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10004, 1, -1, langID, xpath)

            btnCreateDocument.InnerText = ListLangData(0).Lang
            btnSeachDocument.InnerText = ListLangData(1).Lang

            btnSave.InnerText = ListLangData(2).Lang
            btnAppove.InnerText = ListLangData(3).Lang
            btnCancelDocment.InnerText = ListLangData(4).Lang
            btnPrint.InnerText = ListLangData(5).Lang

            btnSaveMaterial.InnerText = ListLangData(6).Lang
            btnCancelMaterial.InnerText = ListLangData(7).Lang
            btnDelete.InnerText = ListLangData(8).Lang
            btnCreateDocumentfromTemplate.InnerText = "แสดงวัตถุดิบที่ใช้ไป"


            ' Block 2 holds the field labels. Positions 3 and 5 are not read here.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10004, 2, -1, langID, xpath)

            lb1.Text = ListLangData(0).Lang
            lb2.Text = ListLangData(1).Lang
            lb3.Text = ListLangData(2).Lang
            lb5.Text = ListLangData(4).Lang
            lb7.Text = ListLangData(6).Lang
            lb8.Text = ListLangData(7).Lang
            ' Language 2 gets the Thai captions below and every other language the English ones.
            ' Both sets are hard-coded rather than read from the XML.
            If langID = 2 Then
                lh99.Text = "สต๊อก"
                lh100.Text = "ต้นทุน"
                lh101.Text = "ปรับต้นทุน"
                lt.Text = "เอกสารปรับเพิ่ม-ลด ใบรับสินค้าที่มีราคา"

                lh3.Text = "ปรับจำนวน"
            Else
                lh99.Text = "Stock"
                lh100.Text = "Cost"
                lh101.Text = "Adjust Cost"
                lt.Text = "Adjust Receive Document"

                lh3.Text = "Adjust Qty."
            End If


            ' Block 3 holds the table column headers. Position 2 is not read here.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10004, 3, -1, langID, xpath)
            lh1.Text = ListLangData(0).Lang
            lh2.Text = ListLangData(1).Lang
            lh4.Text = ListLangData(3).Lang

            ' Block 5 holds the confirm and alert messages. Position 4 is skipped.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10004, 5, -1, langID, xpath)
            msgSave = ListLangData(0).Lang
            msgApprove = ListLangData(1).Lang
            msgCancel = ListLangData(2).Lang
            msgDelete = ListLangData(3).Lang
            msgCheckMaterial = ListLangData(5).Lang

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Renders the loaded document: status, date and inventory selectors, line-button visibility,
    ''' the line table, a footer with staff names and, for an edited line, the edit controls. Rows
    ''' before the edited line go to tr1 and rows after it to tr2. The edited line is not drawn as a
    ''' row; its values fill the edit row instead. Callers pass the field docData, which is also
    ''' what the body reads.
    ''' </summary>
    Public Sub ShowReport(ByVal objDocData As Document_Data, ByVal actionBy As FocusControl)
        Dim matCode As String = ""
        Dim matNmae As String = ""
        Dim matExtraText1 As String = ""
        Dim countDocDetail As Integer = 0
        Dim countDocDetailChk As Integer = 0
        Dim nowCount As Integer = 0
        Dim old_DocumentNumber As String = ""
        Dim old_matCode As String = ""
        Dim foundContent As Boolean = False

        Dim matCode_edit As String = ""
        Dim matUnitID_edit As Integer = 0
        Dim matAmount_edit As Decimal = 0
        Dim mat_price As Decimal = 0
        Dim mat_unitPrice As Decimal = 0

        ''******************** Show Document *******************

        '***************** Document detail **************
        Dim No As Integer = 1

        ' Status -1 means no document is loaded, so no status name is looked up.
        If docData.DocumentStatus = -1 Then
            lbDocumentStatus.Text = "-"
        Else
            ' The status label is the text of the first Documents.Status entry whose value equals
            ' the document status. If none matches, the label keeps its previous text.
            Dim docStatus As List(Of ListItem_Data) = Documents.Status(langID)
            If docStatus.Count > 0 Then
                For i = 0 To docStatus.Count - 1
                    If docStatus(i).Value = docData.DocumentStatus Then
                        lbDocumentStatus.Text = docStatus(i).Text
                        Exit For
                    End If
                Next
            End If
        End If

        ' For a saved document (status above 0), the inventory list is rebuilt and the date lists
        ' are cut down to the document's own day, month and year.
        If docData.DocumentStatus > 0 Then
            ShopInfo(docData.DocumentShopID)

            ShowYear(docData.DocumentDate.Year)
            ShowMonth(docData.DocumentDate.Month)
            ShowDay(docData.DocumentDate.Day)
            ' The inventory selection is set only when both inventory lists have items.
            If ddlInv.Items.Count > 0 And ddlToInv.Items.Count > 0 Then
                ddlInv.SelectedValue = docData.DocumentInventoryID
            End If
        Else
            If ddlInv.Items.Count > 0 And ddlToInv.Items.Count > 0 Then
                ddlInv.SelectedValue = docData.DocumentInventoryID
            End If
        End If

        lbDocumentName.Text = docData.DocumentTypeName
        lbDocumentNumber.Text = docData.DocumentNumber

        ' A Date compared with Nothing tests for Date.MinValue, which is how an unset document
        ' date reaches this point; today's date is shown in that case.
        If docData.DocumentDate = Nothing Then
            RdoDocs_DdlDay.SelectedValue = Now.Day
            RdoDocs_DdlMonth.SelectedValue = Now.Month
            RdoDocs_DdlYear.SelectedValue = Now.Year
        Else
            RdoDocs_DdlDay.SelectedValue = docData.DocumentDate.Day
            RdoDocs_DdlMonth.SelectedValue = docData.DocumentDate.Month
            RdoDocs_DdlYear.SelectedValue = docData.DocumentDate.Year
        End If
        txtNote.Text = docData.DocumentNote

        ' An unset due date selects -1 in all three due-date lists. btnSave_ServerClick later
        ' reads that as "no due date".
        If docData.DueDate = Nothing Then
            RdoDues_DdlDay.SelectedValue = -1
            RdoDues_DdlMonth.SelectedValue = -1
            RdoDues_DdlYear.SelectedValue = -1
        Else
            RdoDues_DdlDay.SelectedValue = docData.DueDate.Day
            RdoDues_DdlMonth.SelectedValue = docData.DueDate.Month
            RdoDues_DdlYear.SelectedValue = docData.DueDate.Year
        End If

        ''*********** Check Action Add Material *************
        If Not Request.QueryString("Action") Is Nothing Then
            If Request.QueryString("Action") = 2 Then
                btnSaveMaterial.Visible = True
                btnDelete.Visible = True
                btnCancelMaterial.Visible = False
            ElseIf Request.QueryString("Action") = 3 Then
                btnSaveMaterial.Visible = True
                btnDelete.Visible = False
                btnCancelMaterial.Visible = True
            Else
                btnSaveMaterial.Visible = True
                btnDelete.Visible = True
                btnCancelMaterial.Visible = False
            End If
        End If

        ' Markup for the header checkbox, with class chks_11. The row checkboxes below use class
        ' chks_12 and name "chk", which btnDelete_ServerClick reads back.
        chk.InnerHtml = " <input type=""checkbox"" id=""chks_11"" type=""checkbox"" class=""chks_11"">"

        Dim trData As New StringBuilder
        Dim tbData As New StringBuilder
        Dim htmlFooterBody As New StringBuilder

        ' Delete is usable only when the document has lines.
        If docData.DocDetailList.Count > 0 Then
            btnDelete.Disabled = False
        Else
            btnDelete.Disabled = True
        End If

        ' countDocDetail holds the DocDetailID to open in the edit row. It stays 0 unless ModeEdit
        ' supplies DocDetailID. A selMaterial return on the first render forces -1, so the
        ' material picked in the popup goes into the edit row instead of an existing line.
        If docData.DocDetailList.Count > 0 Then
            If Not Request.QueryString("selMaterial") Is Nothing Then
                Select Case actionBy
                    Case FocusControl.Initail
                        countDocDetail = -1
                    Case Else
                        If Not Request.QueryString("ModeEdit") Is Nothing Then
                            countDocDetail = CInt(Request.QueryString("DocDetailID"))

                        End If
                End Select
            Else
                If Not Request.QueryString("ModeEdit") Is Nothing Then
                    countDocDetail = CInt(Request.QueryString("DocDetailID"))

                End If
            End If

            For i = 0 To docData.DocDetailList.Count - 1
                ''*********** Check Show Only Group Header **************
                If docData.DocDetailList(i).DocDetailID <> docData.DocDetailList(i).AdjustLinkGroup Then
                    ' This is the line being edited. Its code, unit, amount and stored net price
                    ' go to the edit controls instead of a table row. Setting countDocDetailChk to
                    ' -1 sends every later row into tr2.
                    If countDocDetail = docData.DocDetailList(i).DocDetailID Then
                        foundContent = True

                        matCode_edit = docData.DocDetailList(i).MaterialCode
                        matUnitID_edit = docData.DocDetailList(i).UnitID
                        ' The round trip through "###0.00" rounds the amount to two decimals, for
                        ' example 2.345 becomes 2.35.
                        matAmount_edit = CDec(docData.DocDetailList(i).Amount.ToString("###0.00", InvC))
                        mat_unitPrice = CDec(objDocData.DocDetailList(i).MaterialNetPrice.ToString("###0.00", InvC))

                        countDocDetailChk = -1

                        ' Stores the list position of the edited line. UpdateMaterialInDocDetial
                        ' later turns it into DocDetailID position+1.
                        hdfIndexList.Value = i

                    Else
                        ''***************** Set value ****************
                        If countDocDetailChk > -1 Then
                            ' nowCount alternates the row1 and row0 classes, so shown rows get
                            ' alternating styles.
                            If nowCount = 0 Then
                                trData.Append("<tr class=""row1""" & old_matCode & ">")
                                nowCount = 1
                            Else
                                trData.Append("<tr class=""row0""" & old_matCode & ">")
                                nowCount = 0
                            End If

                            trData.Append("<td style=""text-align:center;"">" & No & "</td>")
                            ' The checkbox value is the line's AdjustLinkGroup.
                            ' DeleteMaterialInDocDetail deletes by that column, so checking a row
                            ' removes both lines of its pair.
                            trData.Append("<td style=""text-align:center;""><input type=""checkbox"" id=""cb" & i & """ class=""chks_12"" name=""chk"" value=""" & docData.DocDetailList(i).AdjustLinkGroup & """></td>")

                            ' Only a saved document (status 1) turns the code into a link that
                            ' reopens the page in Action 3 edit mode for this line.
                            If docData.DocumentStatus = 1 Then
                                trData.Append("<td style=""text-align:left;""><a href=""AddReduceStockAndCost_New.aspx?Action=3&ModeEdit=1&DocDetailID=" & docData.DocDetailList(i).DocDetailID & "&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & """>" & docData.DocDetailList(i).MaterialCode & "</a></td>")
                            Else
                                trData.Append("<td style=""text-align:left;"">" & docData.DocDetailList(i).MaterialCode & "</td>")
                            End If

                            trData.Append(" <td style=""text-align:left;"">" & docData.DocDetailList(i).MaterialName & "</td>")
                            ' ExtraText1 and ExtraText2 are written out unescaped.
                            ' btnSaveMaterial_ServerClick fills them with the stock and cost span
                            ' markup that was on screen when the line was saved.
                            trData.Append("<td>" & docData.DocDetailList(i).ExtraText1 & "</td>")
                            trData.Append("<td>" & docData.DocDetailList(i).ExtraText2 & "</td>")
                            trData.Append("<td style=""text-align:center;"">" & docData.DocDetailList(i).Amount.ToString("###0.00", InvC) & "</td>")
                            trData.Append("<td style=""text-align:center;"">" & docData.DocDetailList(i).MaterialNetPrice.ToString("###0.00", InvC) & "</td>")
                            trData.Append("<td style=""text-align:left;"">" & docData.DocDetailList(i).UnitName & "</td>")
                            trData.Append("<td></td>")
                            trData.Append("</tr>")
                        Else
                            If nowCount = 0 Then
                                tbData.Append("<tr class=""row1""" & old_matCode & ">")
                                nowCount = 1
                            Else
                                tbData.Append("<tr class=""row0""" & old_matCode & ">")
                                nowCount = 0
                            End If

                            tbData.Append("<td style=""text-align:center;"">" & No & "</td>")
                            tbData.Append("<td style=""text-align:center;""><input type=""checkbox"" id=""cb" & i & """ class=""chks_12"" name=""chk"" value=""" & docData.DocDetailList(i).DocDetailID & """></td>")

                            If docData.DocumentStatus = 1 Then
                                tbData.Append("<td style=""text-align:left;""><a href=""AddReduceStockAndCost_New.aspx?Action=3&ModeEdit=1&DocDetailID=" & docData.DocDetailList(i).DocDetailID & "&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & """>" & docData.DocDetailList(i).MaterialCode & "</a></td>")
                            Else
                                tbData.Append("<td style=""text-align:left;"">" & docData.DocDetailList(i).MaterialCode & "</td>")
                            End If

                            tbData.Append(" <td style=""text-align:left;"">" & docData.DocDetailList(i).MaterialName & "</td>")
                            tbData.Append("<td>" & docData.DocDetailList(i).ExtraText1 & "</td>")
                            tbData.Append("<td>" & docData.DocDetailList(i).ExtraText2 & "</td>")
                            tbData.Append("<td style=""text-align:center;"">" & docData.DocDetailList(i).Amount.ToString("###0.00", InvC) & "</td>")
                            tbData.Append("<td style=""text-align:center;"">" & docData.DocDetailList(i).MaterialNetPrice.ToString("###0.00", InvC) & "</td>")
                            tbData.Append("<td style=""text-align:left;"">" & docData.DocDetailList(i).UnitName & "</td>")
                            tbData.Append("<td></td>")
                            tbData.Append("</tr>")
                        End If

                    End If

                    ' No also advances for the edited line, so rows after it keep the numbers they
                    ' would have had.
                    No = No + 1
                End If
            Next
        End If

        htmlFooterBody.Append("<tfoot>")
        htmlFooterBody.Append("<tr style=""height:25px;"">")
        htmlFooterBody.Append("<td colspan=""10"">")

        htmlFooterBody.Append("<div class=""pagination"">")

        ' Each non-zero staff ID costs one StaffInfo database lookup. A failed lookup prints the
        ' caption with an empty name.
        If Not docData.InsertStaffID <= 0 Then
            htmlFooterBody.Append("<span style=""font-weight : bold;"">Created by: </span><span>" & StaffInfo(docData.InsertStaffID) & "</span> &nbsp;&nbsp;")
        End If

        If Not docData.UpdateStaffID <= 0 Then
            htmlFooterBody.Append("<span style=""font-weight : bold;"">Updated by: </span><span>" & StaffInfo(docData.UpdateStaffID) & "</span> &nbsp;&nbsp;")
        End If

        If Not docData.ApproveDocStaffID <= 0 Then
            htmlFooterBody.Append("<span style=""font-weight : bold;"">Approve by: </span><span>" & StaffInfo(docData.ApproveDocStaffID) & "</span> &nbsp;&nbsp;")
        End If

        If Not docData.CancelStaffID <= 0 Then
            htmlFooterBody.Append("<span style=""font-weight : bold;"">Cancel by: </span><span>" & StaffInfo(docData.CancelStaffID) & "</span> &nbsp;&nbsp;")
        End If

        htmlFooterBody.Append("</div>")
        htmlFooterBody.Append("</td>")
        htmlFooterBody.Append("</tr>")
        htmlFooterBody.Append("</tfoot>")

        ' The edit row is visible only for a saved document (status 1); working, cancelled and
        ' approved documents cannot edit lines here.
        If docData.DocumentStatus <> 1 Then
            trEdit.Style.Add("display", "none")
        End If

        tr1.Text = trData.ToString
        tr2.Text = tbData.ToString
        ft.Text = htmlFooterBody.ToString


        ''*********** Search Material **************
        ''***************** Set Detail ******************
        Dim listMaterialDocDetailByCode As List(Of ListMaterialDetail_Data)
        Dim resultText As String = ""

        ''*********** SearchMaterial From EditIndex ***************
        If foundContent Then
            listMaterialDocDetailByCode = SearchMaterialByCodeAndName(docData, matCode_edit, resultText)
            If listMaterialDocDetailByCode.Count > 0 Then
                btnSaveMaterial.Disabled = False

                ''************* Set Control ***************
                txtCode.Text = matCode_edit

                txtAmount.Text = matAmount_edit.ToString("###0.00", InvC)

                lbMaterialName.Text = listMaterialDocDetailByCode(0).MaterialName
                lbMaterialName.ForeColor = Drawing.Color.Black

                ' The edited DocDetailID and stored unit are passed so the unit list is built for
                ' this line and the stored unit is selected. The shop comes from the
                ' DocumentShopID query value.
                UnitName(docData, FocusControl.Price, countDocDetail, listMaterialDocDetailByCode(0).MaterialID, matUnitID_edit, _
                             CInt(Request.QueryString("DocumentShopID")))

                Select Case actionBy
                    Case FocusControl.Amount, FocusControl.Price, FocusControl.Discount, _
                         FocusControl.VAT
                        mat_unitPrice = CDec(txtPricePerUnit.Text)
                        mat_price = objInv.CalculateMaterialTotalPrice(matAmount_edit, mat_unitPrice, 0, False, 0)
                    Case Else
                        txtPricePerUnit.Text = mat_unitPrice
                        mat_price = objInv.CalculateMaterialTotalPrice(matAmount_edit, mat_unitPrice, 0, False, 0)
                End Select
            End If

            ''*************** Focus Control ****************
            Select Case actionBy
                ' After an amount change focus moves to the unit list, and after a unit change to
                ' the save button, following the entry order of the edit row.
                Case FocusControl.Amount
                    ddlUnit.Focus()
                Case FocusControl.Unit
                    If Not Request.QueryString("Action") Is Nothing Then
                        If Request.QueryString("Action") = 2 Then
                            btnSaveMaterial.Focus()
                        ElseIf Request.QueryString("Action") = 3 Then
                            btnSaveMaterial.Focus()
                        End If
                    End If
            End Select
        ElseIf Not Request.QueryString("selMaterial") Is Nothing And actionBy = FocusControl.Initail Then
            listMaterialDocDetailByCode = SearchMaterialByCodeAndName(docData, Request.QueryString("MaterialCode"), resultText)
            If listMaterialDocDetailByCode.Count > 0 Then
                btnSaveMaterial.Disabled = False
                txtCode.Text = Request.QueryString("MaterialCode")
                lbMaterialName.Text = listMaterialDocDetailByCode(0).MaterialName
                lbMaterialName.ForeColor = Drawing.Color.Black

                txtAmount.Text = listMaterialDocDetailByCode(0).AddAmount.ToString("###0.00", InvC)

                ''***************** Search UnitName *****************
                UnitName(docData, FocusControl.Code, countDocDetail, listMaterialDocDetailByCode(0).MaterialID, -1, _
                         CInt(Request.QueryString("DocumentShopID")))

                If IsNumeric(txtAmount.Text) Then
                    matAmount_edit = CDec(txtAmount.Text)
                End If

                If IsNumeric(txtPricePerUnit.Text) Then
                    mat_unitPrice = CDec(txtPricePerUnit.Text)
                End If
            Else
                ' An unknown code disables line saving, shows "No Data" in red and rebuilds the
                ' unit list for material 0. That leaves either the units returned for 0 or the
                ' single "--" placeholder.
                btnSaveMaterial.Disabled = True
                lbMaterialName.Text = "No Data"
                lbMaterialName.ForeColor = Drawing.Color.Red
                txtAmount.Text = Zero.ToString(formatObject.MaterialQtyFormat, InvC)

                ''***************** Set Focus *****************
                txtCode.Focus()

                ''*********** UnitName *************
                UnitName(docData, FocusControl.Code, -1, 0, -1, CInt(Request.QueryString("DocumentShopID")))
            End If


        Else
            ''*************** Focus Control ****************
            Select Case actionBy
                Case FocusControl.Amount
                    ddlUnit.Focus()
                Case FocusControl.Unit
                    If Not Request.QueryString("Action") Is Nothing Then
                        If Request.QueryString("Action") = 2 Then
                            btnSaveMaterial.Focus()
                        ElseIf Request.QueryString("Action") = 3 Then
                            btnSaveMaterial.Focus()
                        End If
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' A year of 0 lists every year in the configured window. Any other year lists only the entry
    ''' whose value equals it, so the list holds at most one item, and none if the year falls
    ''' outside the window.
    ''' </summary>
    Public Sub ShowYear(ByVal selYear As Integer)
        RdoDocs_DdlYear.Items.Clear()

        Dim lstDropDownListDate As List(Of DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Year(langID, startYearInCombo, endYearInCombo)
        If lstDropDownListDate.Count > 0 Then
            Dim xitem As ListItem
            If selYear = 0 Then
                For i = 0 To lstDropDownListDate.Count - 1
                    xitem = New ListItem
                    xitem.Text = lstDropDownListDate(i).Text
                    xitem.Value = lstDropDownListDate(i).Value
                    RdoDocs_DdlYear.Items.Add(xitem)
                Next
            Else
                For i = 0 To lstDropDownListDate.Count - 1
                    If selYear = lstDropDownListDate(i).Value Then
                        xitem = New ListItem
                        xitem.Text = lstDropDownListDate(i).Text
                        xitem.Value = lstDropDownListDate(i).Value
                        RdoDocs_DdlYear.Items.Add(xitem)
                        Exit For
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' The due-date year list always gets every year in the window, so a due date can be chosen
    ''' freely.
    ''' </summary>
    Public Sub ShowDueYear()
        RdoDues_DdlYear.Items.Clear()

        Dim lstDropDownListDate As List(Of DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Year(langID, startYearInCombo, endYearInCombo)
        If lstDropDownListDate.Count > 0 Then
            Dim xitem As ListItem
            For i = 0 To lstDropDownListDate.Count - 1
                xitem = New ListItem
                xitem.Text = lstDropDownListDate(i).Text
                xitem.Value = lstDropDownListDate(i).Value
                RdoDues_DdlYear.Items.Add(xitem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same rule as ShowYear: 0 lists all months, any other value leaves only that month, or an
    ''' empty list if none matches.
    ''' </summary>
    Public Sub ShowMonth(ByVal selMonth As Integer)
        RdoDocs_DdlMonth.Items.Clear()

        Dim lstDropDownListDate As List(Of DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Month(langID)
        If lstDropDownListDate.Count > 0 Then
            Dim xitem As ListItem

            If selMonth = 0 Then

                For i = 0 To lstDropDownListDate.Count - 1
                    xitem = New ListItem
                    xitem.Text = lstDropDownListDate(i).Text
                    xitem.Value = lstDropDownListDate(i).Value
                    RdoDocs_DdlMonth.Items.Add(xitem)
                Next
            Else
                For i = 0 To lstDropDownListDate.Count - 1

                    If selMonth = lstDropDownListDate(i).Value Then
                        xitem = New ListItem
                        xitem.Text = lstDropDownListDate(i).Text
                        xitem.Value = lstDropDownListDate(i).Value
                        RdoDocs_DdlMonth.Items.Add(xitem)
                        Exit For
                    End If

                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the due-date month list with every month.
    ''' </summary>
    Public Sub ShowDueMonth()
        RdoDues_DdlMonth.Items.Clear()

        Dim lstDropDownListDate As List(Of DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Month(langID)
        If lstDropDownListDate.Count > 0 Then
            Dim xitem As ListItem

            For i = 0 To lstDropDownListDate.Count - 1
                xitem = New ListItem
                xitem.Text = lstDropDownListDate(i).Text
                xitem.Value = lstDropDownListDate(i).Value
                RdoDues_DdlMonth.Items.Add(xitem)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Same rule as ShowYear for days: 0 lists all days, any other value leaves only the matching
    ''' day.
    ''' </summary>
    Public Sub ShowDay(ByVal selDay As Integer)
        RdoDocs_DdlDay.Items.Clear()

        Dim lstDropDownListDate As List(Of DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Day(langID)
        If lstDropDownListDate.Count > 0 Then
            Dim xitem As ListItem
            If selDay = 0 Then

                For i = 0 To lstDropDownListDate.Count - 1
                    xitem = New ListItem
                    xitem.Text = lstDropDownListDate(i).Text
                    xitem.Value = lstDropDownListDate(i).Value
                    RdoDocs_DdlDay.Items.Add(xitem)
                Next
            Else
                For i = 0 To lstDropDownListDate.Count - 1
                    If selDay = lstDropDownListDate(i).Value Then
                        xitem = New ListItem
                        xitem.Text = lstDropDownListDate(i).Text
                        xitem.Value = lstDropDownListDate(i).Value
                        RdoDocs_DdlDay.Items.Add(xitem)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Besides the due-date day list, this also rebuilds ddlInv. It uses inventory names for
    ''' document type 39 and, when that list is empty, falls back to Shops.GetInventoryView for
    ''' InvId. Page_Load calls ShopInfo afterwards, which rebuilds ddlInv once more.
    ''' </summary>
    Public Sub ShowDueDay()
        RdoDues_DdlDay.Items.Clear()

        Dim lstDropDownListDate As List(Of DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Day(langID)
        If lstDropDownListDate.Count > 0 Then
            Dim xitem As ListItem

            For i = 0 To lstDropDownListDate.Count - 1
                xitem = New ListItem
                xitem.Text = lstDropDownListDate(i).Text
                xitem.Value = lstDropDownListDate(i).Value
                RdoDues_DdlDay.Items.Add(xitem)
            Next

        End If

        'Combo Inverntory

        Dim lstShopDefault = New List(Of Shop_Data)
        Dim listinventoryname As New List(Of POSInventoryPOROModule.ListInventory_Data)
        objInv.ListInventoryName(staffRoleID, 39, listinventoryname, "")
        If listinventoryname.Count > 0 Then
            ddlInv.Items.Clear()
            If ddlInv.Items.Count = 0 Then
                For i = 0 To listinventoryname.Count - 1
                    ddlInv.Items.Insert(i, listinventoryname(i).InventoryName)
                    ddlInv.Items(i).Value = listinventoryname(i).InventoryID
                Next
            End If
        Else
            lstShopDefault = Shops.GetInventoryView(objDB, objCnn, InvId, staffRoleID)
            ddlInv.Items.Clear()
            If ddlInv.Items.Count = 0 Then
                For i = 0 To lstShopDefault.Count - 1
                    ddlInv.Items.Insert(i, lstShopDefault(i).ProductLevelName)
                    ddlInv.Items(i).Value = lstShopDefault(i).ProductLevelID
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds ddlInv from objInv.ListInventoryName for this page's document type and the staff
    ''' role. When that list is empty it falls back to Shops.GetInventoryView. It then selects
    ''' InvId, which must be one of the values just loaded.
    ''' </summary>
    Public Sub ShopInfo(ByVal selShop As Integer)
        Dim lstShopDefault = New List(Of Shop_Data)
        Dim listinventoryname As New List(Of POSInventoryPOROModule.ListInventory_Data)
        objInv.ListInventoryName(staffRoleID, DocumentTypeID, listinventoryname, "")
        If listinventoryname.Count > 0 Then
            ddlInv.Items.Clear()
            If ddlInv.Items.Count = 0 Then
                For i = 0 To listinventoryname.Count - 1
                    ddlInv.Items.Insert(i, listinventoryname(i).InventoryName)
                    ddlInv.Items(i).Value = listinventoryname(i).InventoryID
                Next
            End If
        Else
            lstShopDefault = Shops.GetInventoryView(objDB, objCnn, InvId, staffRoleID)
            ddlInv.Items.Clear()
            If ddlInv.Items.Count = 0 Then
                For i = 0 To lstShopDefault.Count - 1
                    ddlInv.Items.Insert(i, lstShopDefault(i).ProductLevelName)
                    ddlInv.Items(i).Value = lstShopDefault(i).ProductLevelID
                Next
            End If
        End If


        If ddlInv.Items.Count > 0 Then
            ddlInv.SelectedValue = InvId
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the destination list for fromInvID, falling back to Shops.GetToInventoryView when
    ''' the module returns nothing. ddlInv_SelectedIndexChanged calls it so the destinations follow
    ''' the chosen source inventory.
    ''' </summary>
    Public Sub ToShopInfo(ByVal selShop As Integer, ByVal fromInvID As Integer)

        Dim lstShopDefault = New List(Of Shop_Data)
        Dim listinventoryname As New List(Of POSInventoryPOROModule.ListInventory_Data)
        objInv.ListInventoryViewForSelectInventory(fromInvID, DocumentTypeID, listinventoryname, "")

        If listinventoryname.Count > 0 Then
            ddlToInv.Items.Clear()
            If ddlToInv.Items.Count = 0 Then
                For i = 0 To listinventoryname.Count - 1
                    ddlToInv.Items.Insert(i, listinventoryname(i).InventoryName)
                    ddlToInv.Items(i).Value = listinventoryname(i).InventoryID
                Next
            End If
        Else
            lstShopDefault = Shops.GetToInventoryView(objDB, objCnn, fromInvID, staffRoleID)
            ddlToInv.Items.Clear()
            If ddlToInv.Items.Count = 0 Then
                For i = 0 To lstShopDefault.Count - 1
                    ddlToInv.Items.Insert(i, lstShopDefault(i).ProductLevelName)
                    ddlToInv.Items(i).Value = lstShopDefault(i).ProductLevelID
                Next
            End If
        End If

        ' A "--Select--" entry with value 0 always sits on top, so 0 reaches SaveDocument whenever
        ' no destination is picked.
        ddlToInv.Items.Insert(0, "--Select--")
        ddlToInv.Items(0).Value = 0
    End Sub

    ''' <summary>
    ''' The confirm texts are placed inside single-quoted JavaScript. Clicking Cancel in the browser
    ''' dialog returns false, and no postback is sent. The buttons are then enabled and shown by
    ''' status: 0 working, -1 no document, 1 saved, and 2, 3, 4 and 99 approved or cancelled.
    ''' Approve, cancel and create also depend on the staff permissions that objInv reports.
    ''' </summary>
    Public Sub DisableButton(ByVal docData As Document_Data)
        btnSave.Attributes("onclick") = "if (! confirm('" & msgSave & "')) return false;"
        btnAppove.Attributes("onclick") = "if (! confirm('" & msgApprove & "')) return false;"
        btnCancelDocment.Attributes("onclick") = "if (! confirm('" & msgCancel & "')) return false;"
        btnDelete.Attributes("onclick") = "if (! confirm('" & msgDelete & "')) return false;"

        Select Case docData.DocumentStatus
            Case 0  '***************** Working  ***********************
                btnCreateDocument.Disabled = True
                btnSeachDocument.Disabled = True
                btnSave.Disabled = False
                btnAppove.Disabled = True
                btnCancelDocment.Disabled = False
                btnPrint.Disabled = True

                btnCreateDocument.Style.Add("display", "none")
                btnSeachDocument.Style.Add("display", "none")
                btnAppove.Style.Add("display", "none")
                btnPrint.Style.Add("display", "none")
            ' With no document the page is read-only: the inventory, destination, date and note
            ' inputs are locked, and only create (when permitted) and search remain.
            Case -1 ' Document Deteled
                If objInv.StaffCanPODocument Then
                    btnCreateDocument.Disabled = False
                Else
                    btnCreateDocument.Disabled = True
                End If
                btnSeachDocument.Disabled = False
                btnSave.Disabled = True
                btnAppove.Disabled = True
                btnCancelDocment.Disabled = True
                btnPrint.Disabled = True

                ShopInfo(InvId)
                ddlInv.Enabled = False
                ddlToInv.Enabled = False
                RdoDocs_DdlDay.Enabled = False
                RdoDocs_DdlMonth.Enabled = False
                RdoDocs_DdlYear.Enabled = False
                RdoDues_DdlDay.Enabled = False
                RdoDues_DdlMonth.Enabled = False
                RdoDues_DdlYear.Enabled = False
                txtNote.ReadOnly = True

                btnSave.Style.Add("display", "none")
                btnAppove.Style.Add("display", "none")
                btnCancelDocment.Style.Add("display", "none")
                btnPrint.Style.Add("display", "none")
            Case 1  '******************* Save Document ***************************
                btnCreateDocument.Disabled = False
                btnSeachDocument.Disabled = False
                btnSave.Disabled = False
                If objInv.StaffCanApproveDocument Then
                    btnAppove.Disabled = False
                Else
                    btnAppove.Disabled = True
                End If
                If objInv.StaffCanCancelDocument Then
                    btnCancelDocment.Disabled = False
                Else
                    btnCancelDocment.Disabled = True
                End If
                btnPrint.Disabled = False

                btnPrint.Style.Add("display", "")
                ddlInv.Enabled = False
            ' For approved or cancelled documents, save and approve are hidden. Cancel is first
            ' enabled and then overridden by the staff cancel permission.
            Case 2, 3, 4, 99 '***************** Approve Or Cancel Document ***************************
                btnCreateDocument.Disabled = False
                btnSeachDocument.Disabled = False
                btnSave.Disabled = True
                btnAppove.Disabled = True
                btnCancelDocment.Disabled = False
                btnPrint.Disabled = False

                btnSave.Style.Add("display", "none")
                btnAppove.Style.Add("display", "none")
                If objInv.StaffCanCancelDocument Then
                    btnCancelDocment.Disabled = False
                Else
                    btnCancelDocment.Disabled = True
                End If
                ddlInv.Enabled = False
        End Select

        ' Runs after the Select, so the print button ends up hidden in every status, including
        ' status 1, which had just shown it.
        btnPrint.Style.Add("display", "none")
    End Sub

    ''' <summary>
    ''' Refills ddlUnit for a material and works out stock and cost for the selected unit, or for
    ''' the default unit when selUnitID is -1. The results go to txtAmount, txtPricePerUnit, the
    ''' stock and cost labels and the hidden fields. btnSaveMaterial_ServerClick and
    ''' ddlUnit_SelectedIndexChanged read those hidden fields back.
    ''' </summary>
    Public Sub UnitName(ByVal docData As Document_Data, ByVal actionby As FocusControl, ByVal editDocDetailID As Integer, _
                         ByVal materialID As Integer, ByVal selUnitID As Integer, ByVal ShopID As Integer)
        ''****************** Create Data For Update Or Delete Data in DocDetail ***********************
        Dim M_materialUnitLargeList As New List(Of MaterialUnitForDocDetail_Data)

        Dim lastAverageCostPrice As Decimal
        Dim currentAverageCostPrice As Decimal

        Dim strsql As String = ""
        Dim errorMessage As String = ""

        ddlUnit.Items.Clear()

        Dim selectedUnitID As Integer = 0
        Dim selectedPrice As Decimal = Nothing

        Dim dtLastAverageCost As New DataTable
        Dim dtCurrentAverageCost As New DataTable

        ' ToDate is the first day of the current month and CurrentStockDate is today without a
        ' time. On the 15th of a month the stock tables therefore cover the 1st to the 15th.
        Dim ExpireDate As Date = Now.AddYears(0)
        Dim FromDate As New Date(ExpireDate.AddMonths(-1).Year, ExpireDate.AddMonths(-1).Month, 1)
        Dim ToDate As New Date(Date.Now.Year, Date.Now.Month, 1)

        Dim CurrentStockDate As Date = New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day)
        lastAverageCostPrice = 0
        ' Any failure while building the stock tables is swallowed and leaves them empty, so
        ' stock, cost and price all fall back to zero.
        Try
            dtLastAverageCost = Documents.CreateDummyCurrentStockAddCostByMaterial(objDB, objCnn, ToDate, CurrentStockDate, docData.DocumentShopID, materialID)
            dtCurrentAverageCost = Documents.CreateDummyCurrentStockAddCostByMaterial(objDB, objCnn, ToDate, CurrentStockDate, docData.DocumentShopID, materialID)
        Catch ex As Exception

        End Try

        Dim txtFilter As String = ""
        Dim StockOnHand As Decimal = 0
        currentAverageCostPrice = 0

        Dim htmlStock As String = ""
        Dim htmlCost As String = ""

        Dim LastStockOnHand_Qty As Decimal = 0
        Dim StockOnHand_Qty As Decimal = 0


        ' Takes the first row whose productid equals the material: its netprice becomes
        ' lastAverageCostPrice and its qty becomes LastStockOnHand_Qty. With no table rows both
        ' are 0.
        If dtLastAverageCost.Rows.Count > 0 Then
            Dim foundRows As DataRow() = Nothing

            txtFilter = "productid=" & materialID
            ' Use the Select method to find all rows matching the filter.
            foundRows = dtLastAverageCost.Select(txtFilter)

            If foundRows.GetUpperBound(0) >= 0 Then
                lastAverageCostPrice = CDec(foundRows(0)("netprice"))
                LastStockOnHand_Qty = CDec(foundRows(0)("qty"))
            End If
        Else
            lastAverageCostPrice = 0
            LastStockOnHand_Qty = 0
        End If


        ' From the second table only the qty column of the first matching row is read, into
        ' currentAverageCostPrice. The conversion below turns it into the on-hand stock figure.
        If dtCurrentAverageCost.Rows.Count > 0 Then
            Dim foundRows As DataRow() = Nothing

            txtFilter = "productid=" & materialID
            ' Use the Select method to find all rows matching the filter.
            foundRows = dtCurrentAverageCost.Select(txtFilter)

            If foundRows.GetUpperBound(0) >= 0 Then
                currentAverageCostPrice = CDec(foundRows(0)("qty"))
            End If
        Else
            currentAverageCostPrice = 0
        End If


        ' Unit list for the material, built against the document and the edited line. Each entry
        ' carries a large/small ratio used to convert the small-unit quantities from the stock
        ' tables.
        M_materialUnitLargeList = objInv.GetMaterialUnitNameForAddUpdateDocDetail(docData, editDocDetailID, materialID, False, ShopID)

        Dim unitPrice_New As Decimal
        Dim costPrice_New As Decimal

        If M_materialUnitLargeList.Count > 0 Then
            For i = 0 To M_materialUnitLargeList.Count - 1
                Dim xitem As New ListItem
                xitem.Text = M_materialUnitLargeList(i).UnitLargeName
                xitem.Value = M_materialUnitLargeList(i).UnitLargeID
                ddlUnit.Items.Add(xitem)

                costPrice_New = 0
                unitPrice_New = 0

                ' A real unit ID selects the matching entry. -1 selects the entry flagged
                ' IsDefault. Only the matching entry drives the stock and cost calculation, and
                ' every entry is still added to ddlUnit.
                If selUnitID > -1 Then
                    If M_materialUnitLargeList(i).UnitLargeID = selUnitID Then
                        selectedUnitID = M_materialUnitLargeList(i).UnitLargeID
                        selectedPrice = M_materialUnitLargeList(i).DefaultPrice

                        ' Converts small-unit stock into the chosen unit. For example, qty 24 with
                        ' UnitLargeRatio 1 and UnitSmallRatio 12 gives 2.00. UnitSmallRatio must
                        ' not be 0, because Decimal division by zero throws.
                        StockOnHand = (currentAverageCostPrice * M_materialUnitLargeList(i).UnitLargeRatio) / M_materialUnitLargeList(i).UnitSmallRatio
                        StockOnHand_Qty = (LastStockOnHand_Qty * M_materialUnitLargeList(i).UnitLargeRatio) / M_materialUnitLargeList(i).UnitSmallRatio

                        htmlStock = "<span style=""color:blue;"">" & StockOnHand.ToString("###0.00", InvC) & " " & M_materialUnitLargeList(i).UnitLargeName & "</span>"

                        ' Saved so btnSaveMaterial_ServerClick can pass the old quantity to the
                        ' update overload of AddMaterialInDocDetial.
                        hdfStockOnHand.Value = StockOnHand

                        ' When there is stock, the net price is spread over it: netprice 120 over
                        ' 2.00 units gives 60.00 per unit. With no stock, the net price is shown
                        ' as the cost unchanged.
                        If StockOnHand_Qty > 0 Then
                            '' last cost qty/unit
                            costPrice_New = lastAverageCostPrice / StockOnHand
                        Else
                            '' Last cost 
                            costPrice_New = lastAverageCostPrice

                        End If

                        htmlCost = "<span style=""color:blue;"">" & costPrice_New.ToString("###0.00", InvC) & "</span>"

                        txtAmount.Text = StockOnHand.ToString("###0.00", InvC)

                        ' Multiplying back gives the total value of the stock, for example 2.00 ×
                        ' 60.00 = 120.00. That total goes into the price box and, to four
                        ' decimals, into hdfCurrentCost, the old price of the adjustment pair.
                        unitPrice_New = StockOnHand * costPrice_New
                        txtPricePerUnit.Text = unitPrice_New.ToString("###0.00", InvC)

                        hdfCurrentCost.Value = unitPrice_New.ToString("###0.0000", InvC)

                    End If
                Else
                    ' Same calculation as above, applied to the default unit when no unit was
                    ' asked for.
                    If M_materialUnitLargeList(i).IsDefault Then
                        selectedUnitID = M_materialUnitLargeList(i).UnitLargeID
                        selectedPrice = M_materialUnitLargeList(i).DefaultPrice

                        StockOnHand = (currentAverageCostPrice * M_materialUnitLargeList(i).UnitLargeRatio) / M_materialUnitLargeList(i).UnitSmallRatio
                        StockOnHand_Qty = (LastStockOnHand_Qty * M_materialUnitLargeList(i).UnitLargeRatio) / M_materialUnitLargeList(i).UnitSmallRatio

                        htmlStock = "<span style=""color:blue;"">" & StockOnHand.ToString("###0.00", InvC) & " " & M_materialUnitLargeList(i).UnitLargeName & "</span>"

                        hdfStockOnHand.Value = StockOnHand

                        If StockOnHand_Qty > 0 Then
                            '' last cost qty/unit
                            costPrice_New = lastAverageCostPrice / StockOnHand
                        Else
                            '' Last cost 
                            costPrice_New = lastAverageCostPrice
                        End If

                        htmlCost = "<span style=""color:blue;"">" & costPrice_New.ToString("###0.00", InvC) & "</span>"

                        txtAmount.Text = StockOnHand.ToString("###0.00", InvC)

                        unitPrice_New = StockOnHand * costPrice_New
                        txtPricePerUnit.Text = unitPrice_New.ToString("###0.00", InvC)

                        hdfCurrentCost.Value = unitPrice_New.ToString("###0.0000", InvC)

                    End If

                End If

            Next
        Else
            ' When the material has no units, the list gets a single "--" entry with value -1,
            ' which the selection code below leaves unselected.
            ddlUnit.Items.Insert(0, "--")
            ddlUnit.Items(0).Value = -1
        End If

        ' 0 means no unit matched, so the list keeps its first entry selected.
        If selectedUnitID > 0 Then
            ddlUnit.SelectedValue = selectedUnitID
        End If

        lbMaterialStock.Text = htmlStock
        lbMaterialCost.Text = htmlCost

        lbMaterialName.Text = lbMaterialName.Text

        ' These hidden fields carry the material, unit and edited line into the next postback,
        ' where ddlUnit_SelectedIndexChanged and btnSaveMaterial_ServerClick rebuild their calls
        ' from them.
        hdfMaterialID.Value = materialID
        hdfMaterialUnitID.Value = selectedUnitID
        hdfDocDetailID.Value = editDocDetailID
    End Sub

    ''' <summary>
    ''' Reloads the document from the query string, then fills the edit row for the code typed in
    ''' txtCode. txtCode_TextChanged passes FocusControl.Code, so on that path the lookup branch
    ''' runs rather than the ModeEdit re-render. If the load fails, the staff member's working
    ''' document is shown with the error.
    ''' </summary>
    Public Sub InitailMaterialInControl(ByVal actionBy As FocusControl)
        Dim errorMessage As String = ""
        Dim mat_amount As Decimal = Nothing

        ''************* Check query install or update **************
        ''*********** Reset Data in ListMaterialOrder and OrderTable *************
        If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), _
                           Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), errorMessage) Then
            DisableButton(docData)
            If Not Request.QueryString("ModeEdit") Is Nothing And actionBy = FocusControl.Initail Then
                ShowReport(docData, FocusControl.Initail)

            Else
                Dim listMaterialDocDetailByCode As List(Of ListMaterialDetail_Data)
                listMaterialDocDetailByCode = SearchMaterialByCodeAndName(docData, txtCode.Text, errorMessage)
                If listMaterialDocDetailByCode.Count > 0 Then
                    btnSaveMaterial.Disabled = False

                    lbMaterialName.Text = listMaterialDocDetailByCode(0).MaterialName
                    lbMaterialName.ForeColor = Drawing.Color.Black

                    ' This amount is the material's AddAmount. UnitName below overwrites it with
                    ' the converted stock whenever a unit matches.
                    txtAmount.Text = listMaterialDocDetailByCode(0).AddAmount.ToString("###0.00", InvC)

                    'determine unit for search staock
                    Dim UnitID As Integer = -1
                    ' Prefers the material's own add-unit. Otherwise it uses the current unit
                    ' selection. If that cannot be converted, the exception is swallowed and
                    ' UnitID stays -1, which makes UnitName pick the default unit.
                    Try
                        If listMaterialDocDetailByCode(0).AddUnitLargeID > 0 Then
                            UnitID = listMaterialDocDetailByCode(0).AddUnitLargeID
                        Else
                            UnitID = CInt(ddlUnit.SelectedValue)
                        End If
                    Catch ex As Exception

                    End Try

                    UnitName(docData, FocusControl.Code, -1, listMaterialDocDetailByCode(0).MaterialID, UnitID, _
                             CInt(Request.QueryString("DocumentShopID")))

                    If IsNumeric(txtAmount.Text) Then
                        mat_amount = CDec(txtAmount.Text)
                    End If
                Else
                    btnSaveMaterial.Disabled = True
                    lbMaterialName.Text = "No Data"
                    lbMaterialName.ForeColor = Drawing.Color.Red
                    txtAmount.Text = Zero.ToString("###0.00", InvC)

                    ''***************** Set Focus *****************
                    txtCode.Focus()

                    ''*********** UnitName *************
                    UnitName(docData, FocusControl.Code, -1, 0, -1, CInt(Request.QueryString("DocumentShopID")))

                End If
            End If

        Else
            msgResponse.Text = errorMessage
            CheckDocument(staffID, errorMessage, False, docData)

            DisableButton(docData)
            ShowReport(docData, FocusControl.Initail)
        End If

    End Sub

    ''' <summary>
    ''' Like InitailMaterialInControl, but it keeps the amount already typed and the current unit
    ''' selection. updateRows chooses whether the code comes from txtCode or from the materialCode
    ''' argument. CDec on txtAmount runs first and throws on empty or non-numeric text, before any
    ''' document is loaded.
    ''' </summary>
    Public Sub SetMaterialInControl(ByVal focusControls As FocusControl, ByVal materialCode As String, ByVal updateRows As Boolean)
        Dim errorMessage As String = ""
        Dim mat_amount As Decimal = Nothing
        Dim matCode As String = ""

        If Not updateRows Then
            matCode = txtCode.Text
        Else
            matCode = materialCode
        End If

        mat_amount = CDec(txtAmount.Text)

        ''************* Check query install or update **************
        ''*********** Reset Data in ListMaterialOrder and OrderTable *************
        If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), _
                           Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), errorMessage) Then
            DisableButton(docData)
            ' In edit mode only a re-render is needed: ShowReport refills the edit row for the
            ' line named in the query and focuses according to focusControls.
            If Not Request.QueryString("ModeEdit") Is Nothing Then
                ShowReport(docData, focusControls)

            Else
                Dim listMaterialDocDetailByCode As List(Of ListMaterialDetail_Data)
                listMaterialDocDetailByCode = SearchMaterialByCodeAndName(docData, matCode, errorMessage)
                If listMaterialDocDetailByCode.Count > 0 Then
                    btnSaveMaterial.Disabled = False

                    lbMaterialName.Text = listMaterialDocDetailByCode(0).MaterialName
                    lbMaterialName.ForeColor = Drawing.Color.Black

                    txtAmount.Text = mat_amount.ToString("###0.00", InvC)

                    UnitName(docData, focusControls, -1, listMaterialDocDetailByCode(0).MaterialID, CInt(ddlUnit.SelectedValue), _
                             CInt(Request.QueryString("DocumentShopID")))

                    If IsNumeric(txtAmount.Text) Then
                        mat_amount = CDec(txtAmount.Text)
                    End If
                Else
                    btnSaveMaterial.Disabled = True
                    lbMaterialName.Text = "No Data"
                    lbMaterialName.ForeColor = Drawing.Color.Red
                    txtAmount.Text = Zero.ToString("###0.00", InvC)

                    UnitName(docData, focusControls, -1, 0, CInt(ddlUnit.SelectedValue), _
                             CInt(Request.QueryString("DocumentShopID")))
                End If


                Select Case focusControls
                    Case FocusControl.Amount
                        ddlUnit.Focus()
                    Case FocusControl.Unit
                        btnSaveMaterial.Focus()
                End Select
            End If
        Else
            msgResponse.Text = errorMessage
            CheckDocument(staffID, errorMessage, False, docData)

            DisableButton(docData)
            ShowReport(docData, FocusControl.Initail)
        End If

    End Sub

    ''' <summary>
    ''' Adds a line through the transfer-request add, then sets ExtraText1 on the row whose
    ''' DocDetailID equals the number of lines in docData after the add. EscapeString escapes quotes
    ''' in the text. The result is False if either the load or the add fails.
    ''' </summary>
    Public Function AddMaterialInDocDetial(ByVal materialId As Integer, ByVal Amount As Decimal, ByVal UnitId As Integer, ByVal extra_text1 As String, ByRef resultText As String) As Boolean
        If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), _
                           Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), resultText) Then
            If Not objInv.AddDocDetailForTransferRequest(docData, materialId, Amount, UnitId, resultText) Then
                Return False
            Else
                objDB.sqlExecute("update docdetail set ExtraText1='" & MySqlHelper.EscapeString(extra_text1.ToString) & "' where DocDetailID=" & docData.DocDetailList.Count & " and documentid=" & docData.DocumentID & " and shopid=" & docData.DocumentShopID, objCnn)
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''**************** FOR UPDATE **************************
    Public Function AddMaterialInDocDetial(ByVal materialId As Integer, ByVal OldAmount As Decimal, ByVal Amount As Decimal, ByVal UnitId As Integer, _
                                           ByVal OldPrice As Decimal, ByVal price As Decimal, ByVal discountAmount As Decimal, ByVal discountPercent As Decimal, ByVal vatType As Integer, _
                                           ByVal extra_text1 As String, ByVal extra_text2 As String, ByRef resultText As String) As Boolean

        ' Writes two linked lines. With OldAmount 2, OldPrice 120, Amount 3 and price 150, the
        ' first line has amount -2, unit price 120/-2 = -60 and total (120/2)×-2 = -120, and its
        ' AdjustLinkGroup is its own ID. The second has amount 3, unit price 50 and total 150, and
        ' points to the first line's ID. ShowReport hides the first line and deletes remove both
        ' together.
        Dim unitPrice_new As Decimal = 0

        Dim newAmount As Decimal = 0
        Dim unitPrice_old As Decimal = 0
        Dim newparentDocDetailID As Integer = 0

        Dim unitPrice_temp As Decimal = 0
        Dim unitPrice_newsubNegative As Decimal = 0
        Dim newNB As Decimal = 0
        Dim unitPrice_newsub As Decimal = 0
        Dim newTotalPrice As Decimal = 0


        If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), _
                           Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), resultText) Then
            ''***************** Set Old Amount **************************
            ''**************** Amount = 0 - A0 ************************
            newAmount = 0 - OldAmount
            ''**************** BB = 0 - B0 *************************
            unitPrice_old = OldPrice

            ''************* Check Amount = 0 *************
            If newAmount = 0 Then
                ' With no old quantity the reversing line keeps the old price as its unit price,
                ' and its total is 0 × price = 0.
                unitPrice_temp = unitPrice_old / 1
                newTotalPrice = (unitPrice_old / 1) * newAmount
            Else
                ''************** Find BA1 *****************
                unitPrice_temp = unitPrice_old / newAmount
                ' Dividing by the absolute amount and then multiplying by the signed amount keeps
                ' the total's sign the same as the quantity. For example, old price 120 with -2
                ' units gives -120.
                newTotalPrice = (unitPrice_old / Math.Abs(newAmount)) * newAmount
            End If

            ''***************** Add Old Amount for Document ******************* 
            If Not objInv.AddDocDetailForRODocument(docData, materialId, newAmount, UnitId, unitPrice_temp, discountAmount, discountPercent, vatType, resultText) Then
                Return False
            Else
                ' The first line of the pair is the one just added, at DocDetailID equal to the
                ' line count. Linking it to itself marks it as the pair's head, which ShowReport
                ' hides.
                objDB.sqlExecute("update docdetail set productnetprice=" & newTotalPrice & "," & _
                                 "AdjustLinkGroup=" & docData.DocDetailList.Count & _
                                 " where DocDetailID=" & docData.DocDetailList.Count & " and documentid=" & _
                                 docData.DocumentID & " and shopid=" & docData.DocumentShopID, objCnn)
                newparentDocDetailID = docData.DocDetailList.Count
                ''**************** Add New Amount ****************
                If Amount = 0 Then
                    newTotalPrice = price
                    unitPrice_temp = price / 1
                Else
                    unitPrice_temp = price / Amount
                    ''******************* Find Price **************************
                    newTotalPrice = (price / Math.Abs(Amount)) * Amount
                End If

                ''***************** Add New Amount *******************
                objInv.AddDocDetailForRODocument(docData, materialId, Amount, UnitId, unitPrice_temp, discountAmount, discountPercent, vatType, resultText)

                ' The second line gets the new total, the two extra texts and a link to the head
                ' line's ID, so the table shows it and a delete of the group removes both lines.
                objDB.sqlExecute("update docdetail set productnetprice=" & newTotalPrice & "," & _
                                 "ExtraText1='" & MySqlHelper.EscapeString(extra_text1.ToString) & "'," & _
                                 "ExtraText2='" & MySqlHelper.EscapeString(extra_text2.ToString) & "'," & _
                                 "AdjustLinkGroup=" & newparentDocDetailID & _
                                 " where DocDetailID=" & docData.DocDetailList.Count & " and documentid=" & _
                                 docData.DocumentID & " and shopid=" & docData.DocumentShopID, objCnn)
                Return True
            End If

        Else
            Return False
        End If

    End Function

    Public Function UpdateMaterialInDocDetial(ByVal indexList As Integer, ByVal materialId As Integer, ByVal Amount As Decimal, ByVal UnitId As Integer, ByVal extra_text1 As String, ByRef resultText As String) As Boolean
        If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), _
                           Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), resultText) Then
            If Not objInv.UpdateDocDetailForTransferRequest(docData, indexList, materialId, Amount, UnitId, resultText) Then
                Return False
            Else
                objDB.sqlExecute("update docdetail set ExtraText1='" & MySqlHelper.EscapeString(extra_text1.ToString) & "' where DocDetailID=" & indexList + 1 & " and documentid=" & _
                                 docData.DocumentID & " and shopid=" & docData.DocumentShopID, objCnn)

                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Price arrives as a line total and is split into a unit price for the module. For example,
    ''' Amount 4 and price 100 give unit 25 and total 100, and Amount -4 gives unit -25 and total
    ''' -100. A zero amount keeps the price as both values.
    ''' </summary>
    Public Function UpdateMaterialInDocDetial(ByVal indexList As Integer, ByVal materialId As Integer, ByVal Amount As Decimal, ByVal UnitId As Integer, _
                                              ByVal price As Decimal, ByVal discountAmount As Decimal, ByVal discountPercent As Decimal, ByVal vatType As Integer, ByVal extra_text1 As String, ByRef resultText As String) As Boolean
        If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), _
                           Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), resultText) Then

            Dim unitPrice_new As Decimal = 0
            Dim newTotalPrice As Decimal = 0

            If Amount = 0 Then
                newTotalPrice = price
                unitPrice_new = price / 1
            Else
                unitPrice_new = price / Amount
                ''******************* Find Price **************************
                newTotalPrice = (price / Math.Abs(Amount)) * Amount
            End If

            ''***************** Caculate Price ************************

            If Not objInv.UpdateDocDetailForRODocument(docData, indexList, materialId, Amount, UnitId, _
                                                       unitPrice_new, discountAmount, discountPercent, vatType, resultText) Then
                Return False
            Else
                objDB.sqlExecute("update docdetail set productnetprice=" & newTotalPrice & _
                                 " where DocDetailID=" & indexList + 1 & " and documentid=" & _
                                 docData.DocumentID & " and shopid=" & docData.DocumentShopID, objCnn)

                Return True
            End If

        Else
            Return False
        End If
    End Function

    ''************************* Delete Material ************************
    Public Function DeleteMaterialInDocDetail(ByVal docDetailId() As Integer, ByRef resultText As String) As Boolean
        ' Deletes, for each ID, every line whose adjustlinkgroup equals it, so a single checked
        ' row removes both halves of its pair. The document and shop IDs come straight from the
        ' query string. The result reflects only whether the document could be loaded.
        If LoadNewDocument(Request.QueryString("DocumentShopID"), Request.QueryString("DocumentID"), _
                           Request.QueryString("OldDocumentShopID"), Request.QueryString("OldDocumentID"), resultText) Then
            For i = 0 To docDetailId.Length - 1
                objDB.sqlExecute("DELETE FROM docdetail where adjustlinkgroup=" & docDetailId(i) & " and documentid=" & CInt(Request.QueryString("DocumentID")) & " and shopid=" & CInt(Request.QueryString("DocumentShopID")), objCnn)
            Next

            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' The list is whatever Material_GetMaterialByCode leaves in it. Callers treat a count of 0 as
    ''' "no such material" and use the first entry otherwise.
    ''' </summary>
    Public Function SearchMaterialByCodeAndName(ByVal docData As Document_Data, ByVal searchCode As String, ByRef resultText As String) As List(Of ListMaterialDetail_Data)
        Dim materialDetailList As New List(Of ListMaterialDetail_Data)
        objInv.Material_GetMaterialByCode(searchCode, docData, materialDetailList, resultText)

        Return materialDetailList
    End Function

    ''' <summary>
    ''' Returns the first and last name joined by two spaces, or an empty string when the lookup
    ''' fails.
    ''' </summary>
    Public Function StaffInfo(ByVal staffId As Integer) As String
        Dim resultText As String = ""
        Dim staffData As Staff_Data
        Dim staffName As String = ""

        If Staffs.StaffInfo(objDB, objCnn, staffId, staffData, resultText) Then
            staffName = staffData.StaffFirstName & "  " & staffData.StaffLastName
        Else
            staffName = ""
        End If

        Return staffName
    End Function

    Public Function CreateNewDocument(ByRef resultText As String, ByVal documentdate As Date) As Boolean
        'Search Document WorkingDocument
        Dim selectInvID As Integer


        ' -1 in the inventory list means no choice was made, so the page's own inventory is used
        ' instead.
        If ddlInv.SelectedValue = -1 Then
            selectInvID = InvId
        Else
            selectInvID = ddlInv.SelectedValue
        End If


        ' The hidden document IDs are updated whether or not creation succeeds, so later handlers
        ' see whatever IDs docData holds.
        If objInv.AddReduce_NewDocument(DocumentTypeID, selectInvID, docData, resultText) Then
            hdfDocumentID.Value = docData.DocumentID
            hdfDocumentShopID.Value = docData.DocumentShopID

            Return True
        Else
            hdfDocumentID.Value = docData.DocumentID
            hdfDocumentShopID.Value = docData.DocumentShopID
            Return False
        End If

    End Function

    ''*************************** New Document ***************************
    Public Function CreateNewDocument(ByVal documentId As Integer, ByVal documentShopId As Integer, ByVal documentStatusId As Integer, ByVal refDocumentShopID As Integer, ByRef resultText As String) As Boolean
        ' Same creation path as the two-argument overload; Page_Load uses this one for Action 4.
        Dim selectInvID As Integer
        Dim documentdate As Date

        If ddlInv.SelectedValue = -1 Then
            selectInvID = InvId
        Else
            selectInvID = ddlInv.SelectedValue
        End If

        documentdate = Date.Now
        ''***************** Create New Document Additional New ****************
        If objInv.AddReduce_NewDocument(DocumentTypeID, selectInvID, docData, resultText) Then
            hdfDocumentID.Value = docData.DocumentID
            hdfDocumentShopID.Value = docData.DocumentShopID
            Return True
        Else
            hdfDocumentID.Value = docData.DocumentID
            hdfDocumentShopID.Value = docData.DocumentShopID
            Return False
        End If
    End Function

    ''************************* Save Document ***********************************
    Public Function SaveDocument(ByVal inventoryID As Integer, ByVal toventoryID As Integer, ByVal DocumentDate As Date, ByVal note As String, ByVal invoiceNo As String, ByVal DueDate As Date, ByRef resultText As String) As Boolean
        ' Writes the header fields into the document through the module. The hidden IDs are
        ' refreshed in both outcomes, the same as the other wrappers.
        If objInv.SaveTransferOrRequestDocumentDataIntoDB(docData, inventoryID, toventoryID, DocumentDate, note, DueDate, invoiceNo, resultText) Then
            hdfDocumentID.Value = docData.DocumentID
            hdfDocumentShopID.Value = docData.DocumentShopID

            Return True
        Else
            hdfDocumentID.Value = docData.DocumentID
            hdfDocumentShopID.Value = docData.DocumentShopID

            Return False
        End If
    End Function

    ''************************** Cancel Document *********************************
    Public Function CancelDocment(ByRef docData As Document_Data, ByRef resultText As String) As Boolean
        ' Cancels as the current staff member and refreshes the hidden IDs in both outcomes.
        If objInv.CancelDocument(docData, staffID, resultText) Then
            hdfDocumentID.Value = docData.DocumentID
            hdfDocumentShopID.Value = docData.DocumentShopID

            Return True
        Else
            hdfDocumentID.Value = docData.DocumentID
            hdfDocumentShopID.Value = docData.DocumentShopID

            Return False
        End If
    End Function

    ''************************* Appove Document **********************************
    Public Function ApproveDocument(ByRef docData As Document_Data, ByRef resultText As String) As Boolean
        ' Approval runs only after the date check. It uses the date that check returns, which can
        ' differ from the document's own date.
        Dim newDocumentDate As Date
        If CheckApproveDateDocument(docData, newDocumentDate, resultText) Then
            If objInv.ApproveDirectRODocumentData(docData, newDocumentDate, resultText) Then

                hdfDocumentID.Value = docData.DocumentID
                hdfDocumentShopID.Value = docData.DocumentShopID

                Return True
            Else
                hdfDocumentID.Value = docData.DocumentID
                hdfDocumentShopID.Value = docData.DocumentShopID

                Return False

            End If
        Else
            Return False

        End If

    End Function

    ''' <summary>
    ''' When the module rejects the date, newDocumentDate falls back to the document date and the
    ''' result is False. When it accepts, both inner branches leave the module's date in place.
    ''' </summary>
    Public Function CheckApproveDateDocument(ByRef docData As Document_Data, ByRef newDocumentDate As Date, ByRef resultText As String) As Boolean
        If Not objInv.Document_CheckValidDateForApproveDocument(docData, newDocumentDate, resultText) Then
            newDocumentDate = docData.DocumentDate
            Return False
        Else
            If docData.DocumentDate = newDocumentDate Then
                newDocumentDate = docData.DocumentDate
            Else
                newDocumentDate = newDocumentDate
            End If
            Return True
        End If

    End Function

    ''' <summary>
    ''' Passes the stock list to the module's stock-sufficiency check and returns its result.
    ''' </summary>
    Public Function CheckMaterialInSockForTransfer(ByVal docData As Document_Data, ByRef dtMaterialInStock As List(Of MaterialTransferAndCurrentAmount_Data)) As Boolean
        If objInv.CheckMaterialInStockEnoughForTransferDocument(docData, dtMaterialInStock) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''********************* Check Shop **************************
    Public Function CheckDocument(ByVal StaffID As Integer, ByRef resultText As String, ByRef foundDocument As Boolean, ByRef docData As Document_Data) As Boolean
        ' Looks up the staff member's working document of this page's type. A document found in
        ' status 0 is cancelled and re-rendered, so every fallback here clears an unfinished
        ' document. Callers that pass the literal False for foundDocument lose the ByRef result,
        ' as VB allows.
        If objInv.SearchWorkingDocumentForThisStaff(StaffID, DocumentTypeID, foundDocument, docData, resultText) Then
            ''*********** Check Cancel Document *********
            If docData.DocumentStatus = 0 Then ''*********** Cancel Document ************
                objInv.CancelDocument(docData, resultText)
                ShowReport(docData, FocusControl.Initail)
            End If

            hdfDocumentID.Value = docData.DocumentID
            hdfDocumentShopID.Value = docData.DocumentShopID

            Return True
        Else
            hdfDocumentID.Value = docData.DocumentID
            hdfDocumentShopID.Value = docData.DocumentShopID

            Return False
        End If
    End Function

    ''' <summary>
    ''' Note the argument order: shop before document. Callers pass raw query strings, which VB
    ''' converts; a missing value becomes 0 and a non-numeric one throws. The hidden IDs are
    ''' refreshed whether or not the load succeeds.
    ''' </summary>
    Public Function LoadNewDocument(ByVal ShopID As Integer, ByVal DocID As Integer, ByVal oldShopID As Integer, oldDocID As Integer, _
        ByRef resultText As String) As Boolean

        If objInv.LoadDocumentDetail(DocID, ShopID, False, oldDocID, oldShopID, docData, resultText) Then
            hdfDocumentID.Value = docData.DocumentID
            hdfDocumentShopID.Value = docData.DocumentShopID

            Return True
        Else
            hdfDocumentID.Value = docData.DocumentID
            hdfDocumentShopID.Value = docData.DocumentShopID

            Return False
        End If
    End Function

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
        ' Closes the connection that every handler on the page shares.
        objCnn.Close()
    End Sub

    ''********** Button Properties *********
    Protected Sub btnCreateDocument_ServerClick(sender As Object, e As EventArgs) Handles btnCreateDocument.ServerClick
        Dim errorMessage As String = ""
        ' The date comes from the three dropdowns. New Date throws when they form an impossible
        ' date, such as day 31 in a 30-day month.
        Dim documentdate As New Date(RdoDocs_DdlYear.SelectedValue, RdoDocs_DdlMonth.SelectedValue, RdoDocs_DdlDay.SelectedValue)

        ' Success redirects with Action 1, so the fresh request loads the new document through the
        ' normal Page_Load path.
        If CreateNewDocument(errorMessage, documentdate) Then
            Response.Redirect("AddReduceStockAndCost_New.aspx?Action=1&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
        Else
            msgResponse.Text = errorMessage
            CheckDocument(staffID, errorMessage, False, docData)

            DisableButton(docData)
            ShowReport(docData, FocusControl.Initail)
        End If

    End Sub

    ''' <summary>
    ''' Resolves which document to save: the hidden fields when there is no Action or Action is 1,
    ''' otherwise the query string. It reloads that document, builds the dates and saves the header.
    ''' Success reloads the page in Action 2.
    ''' </summary>
    Protected Sub btnSave_ServerClick(sender As Object, e As EventArgs) Handles btnSave.ServerClick
        Dim newDocumentDate As Date
        Dim documentId As Integer
        Dim documentShopId As Integer
        Dim dueDate As Date
        Dim errorMessage As String = ""
        Dim oldDocumentShopId() As String = New String(2) {}

        ''************** Get Document Date *************************
        newDocumentDate = New Date(RdoDocs_DdlYear.SelectedValue, RdoDocs_DdlMonth.SelectedValue, RdoDocs_DdlDay.SelectedValue)
        ''*************** Check DocumentShopID *************
        documentId = 0
        documentShopId = 0

        If Request.QueryString("Action") Is Nothing Or Request.QueryString("Action") = 1 Then
            documentId = CInt(hdfDocumentID.Value)
            documentShopId = CInt(hdfDocumentShopID.Value)
        Else
            If Not Request.QueryString("DocumentID") Is Nothing Then
                documentId = CInt(Request.QueryString("DocumentID"))
            End If
            If Not Request.QueryString("DocumentShopID") Is Nothing Then
                documentShopId = CInt(Request.QueryString("DocumentShopID"))
            End If
        End If
        ''*********** Check Save DocumentShopID and DocumentID *************
        If LoadNewDocument(documentShopId, documentId, 0, 0, errorMessage) Then
            ' A due date is built only when all three due lists hold real values. Otherwise
            ' dueDate stays Date.MinValue.
            If RdoDues_DdlDay.SelectedValue > -1 And RdoDues_DdlMonth.SelectedValue > -1 And RdoDues_DdlYear.SelectedValue > -1 Then
                dueDate = New Date(RdoDues_DdlYear.SelectedValue, RdoDues_DdlMonth.SelectedValue, RdoDues_DdlDay.SelectedValue)
            End If


            ' Single quotes and equals signs are removed from the note before it is saved.
            If Not SaveDocument(ddlInv.SelectedValue, ddlToInv.SelectedValue, newDocumentDate, txtNote.Text.Replace("'", "").Replace("=", ""), "", dueDate, errorMessage) Then
                msgResponse.Text = errorMessage
                Dim foundDocument As Boolean

                CheckDocument(staffID, errorMessage, foundDocument, docData)

                DisableButton(docData)
                ShowReport(docData, FocusControl.Initail)

            Else
                Response.Redirect("AddReduceStockAndCost_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)

            End If
        End If

    End Sub

    Protected Sub btnCancelDocment_ServerClick(sender As Object, e As EventArgs) Handles btnCancelDocment.ServerClick
        ' Resolves the document IDs by the same rule as btnSave_ServerClick, reloads the document
        ' and cancels it. Success returns to the Action 2 view.
        Dim errorMessage As String = ""
        Dim foundDocument As Boolean

        Dim documentId As Integer = 0
        Dim documentShopId As Integer = 0

        ''************ Check ***************
        If Request.QueryString("Action") Is Nothing Or Request.QueryString("Action") = 1 Then
            documentId = CInt(hdfDocumentID.Value)
            documentShopId = CInt(hdfDocumentShopID.Value)
        Else
            If Not Request.QueryString("DocumentID") Is Nothing Then
                documentId = CInt(Request.QueryString("DocumentID"))
            End If
            If Not Request.QueryString("DocumentShopID") Is Nothing Then
                documentShopId = CInt(Request.QueryString("DocumentShopID"))
            End If
        End If
        ''*********************** Cancel Document ****************************
        If LoadNewDocument(documentShopId, documentId, 0, 0, errorMessage) Then
            If Not CancelDocment(docData, errorMessage) Then
                ''*********** Show Error ************
                msgResponse.Text = errorMessage
                CheckDocument(staffID, errorMessage, foundDocument, docData)

                DisableButton(docData)
                ShowReport(docData, FocusControl.Initail)
            Else
                Response.Redirect("AddReduceStockAndCost_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
            End If
        End If

    End Sub

    Protected Sub btnSeachDocument_ServerClick(sender As Object, e As EventArgs) Handles btnSeachDocument.ServerClick
        ' Opens the search page in a new window with this document's IDs and pms_url. The script
        ' is registered under the key "KEY", which the other popup handlers also use.
        Dim scriptText As String = ""

        scriptText = scriptText & "window.open('SearchDocument.aspx?RequestFormID=AddReduceStockAndCost_New&DocumentID=" & hdfDocumentID.Value & _
        "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & "','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"


        Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", scriptText, True)

    End Sub

    ''****************** Material Properties *******************
    Protected Sub txtCode_TextChanged(sender As Object, e As EventArgs) Handles txtCode.TextChanged
        ' A change of material code refills the edit row, stock and cost through
        ' InitailMaterialInControl.
        InitailMaterialInControl(FocusControl.Code)
    End Sub

    Protected Sub ddlUnit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlUnit.SelectedIndexChanged
        ' Resolves the document IDs by the same rule as btnSave_ServerClick. After a reload,
        ' UnitName recomputes stock and cost for the newly chosen unit, using the material and
        ' line stored in the hidden fields by the previous UnitName call.
        Dim errorMessage As String = ""
        Dim documentId As Integer = 0
        Dim documentShopId As Integer = 0

        ''************ Check ***************
        If Request.QueryString("Action") Is Nothing Or Request.QueryString("Action") = 1 Then
            documentId = CInt(hdfDocumentID.Value)
            documentShopId = CInt(hdfDocumentShopID.Value)
        Else
            If Not Request.QueryString("DocumentID") Is Nothing Then
                documentId = CInt(Request.QueryString("DocumentID"))
            End If
            If Not Request.QueryString("DocumentShopID") Is Nothing Then
                documentShopId = CInt(Request.QueryString("DocumentShopID"))
            End If
        End If

        If LoadNewDocument(documentShopId, documentId, 0, 0, errorMessage) Then
            ''**************** UnitName for search Document *******************
            UnitName(docData, FocusControl.Price, CInt(hdfDocDetailID.Value), CInt(hdfMaterialID.Value), CInt(ddlUnit.SelectedValue), _
                             CInt(Request.QueryString("DocumentShopID")))
        End If

    End Sub

    ''************** Edit Document *************
    Protected Sub btnSaveMaterial_ServerClick(sender As Object, e As EventArgs) Handles btnSaveMaterial.ServerClick
        ' Non-numeric amount or price text leaves the value at 0. Action 2 adds an adjustment
        ' pair: the old stock and cost come from hdfStockOnHand and hdfCurrentCost, the new values
        ' are the ones typed, and the stock and cost label markup is stored as the extra texts.
        ' Action 3 updates the line at hdfIndexList. Success returns to the Action 2 view.
        Dim errorMessage As String = ""
        Dim Amount As Decimal = Nothing
        Dim unitPrice As Decimal = Nothing
        Dim unitPrice_old As Decimal = Nothing
        Dim unitPrice_new As Decimal = Nothing

        Dim foundDocument As Boolean

        Try
            errorMessage = ""

            Amount = Nothing
            unitPrice = Nothing
            unitPrice_old = Nothing
            unitPrice_new = Nothing

            ''******************* Check Formate **************************
            If IsNumeric(txtAmount.Text) Then
                Amount = CDec(txtAmount.Text)
            End If

            If IsNumeric(txtPricePerUnit.Text) Then
                unitPrice = CDec(txtPricePerUnit.Text)
            End If

            ''**************************************** Add or Update  *************************************
            If Request.QueryString("Action") = 2 Then
                ' Example: if UnitName left stock 2 and cost 120.0000 and the user enters 3 and
                ' 150, this writes the reversing line (-2, -120) and the new line (3, 150).
                If AddMaterialInDocDetial(CInt(hdfMaterialID.Value), CDec(hdfStockOnHand.Value), Amount, CInt(ddlUnit.SelectedValue), CDec(hdfCurrentCost.Value), unitPrice, 0.0, 0.0, 0, lbMaterialStock.Text, lbMaterialCost.Text, errorMessage) Then
                    Response.Redirect("AddReduceStockAndCost_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                Else
                    msgResponse.Text = errorMessage
                    CheckDocument(staffID, errorMessage, foundDocument, docData)

                    DisableButton(docData)
                    ShowReport(docData, FocusControl.Initail)
                End If
            ElseIf Request.QueryString("Action") = 3 Then
                If UpdateMaterialInDocDetial(CInt(hdfIndexList.Value), CInt(hdfMaterialID.Value), Amount, CInt(ddlUnit.SelectedValue), unitPrice, 0.0, 0.0, 0, lbMaterialStock.Text, errorMessage) Then
                    Response.Redirect("AddReduceStockAndCost_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                Else
                    msgResponse.Text = errorMessage
                    CheckDocument(staffID, errorMessage, foundDocument, docData)
                    DisableButton(docData)
                    ShowReport(docData, FocusControl.Initail)
                End If
            End If


        Catch ex As Exception
            ' Any exception from parsing or saving is shown in the message label rather than
            ' raised.
            msgResponse.Text = ex.Message
        End Try

    End Sub

    ''****************** Cancel Document ********************
    Protected Sub btnCancelMaterial_ServerClick(sender As Object, e As EventArgs) Handles btnCancelMaterial.ServerClick
        ' Leaves edit mode by reloading the document view without ModeEdit or DocDetailID.
        Response.Redirect("AddReduceStockAndCost_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
    End Sub

    ''***************** Approve Document *******************
    Protected Sub btnAppove_ServerClick(sender As Object, e As EventArgs) Handles btnAppove.ServerClick
        ' Resolves the document IDs by the same rule as btnSave_ServerClick and reads
        ' AllowTranferWhenNoMaterialInStock from the property table, defaulting to 2 when the read
        ' fails. A document with lines goes to ApproveDocument. An empty one only raises the
        ' msgCheckMaterial alert.
        Dim errorMessage As String = ""
        Dim documentId As Integer = 0
        Dim documentShopId As Integer = 0

        Dim dtAllowTranferWhenNoMaterialInStock As New DataTable
        Dim strsql As String = ""
        Dim AllowTranferWhenNoMaterialInStock As Integer = 2

        ''************ Check ***************
        If Request.QueryString("Action") Is Nothing Or Request.QueryString("Action") = 1 Then
            documentId = CInt(hdfDocumentID.Value)
            documentShopId = CInt(hdfDocumentShopID.Value)
        Else
            If Not Request.QueryString("DocumentID") Is Nothing Then
                documentId = CInt(Request.QueryString("DocumentID"))
            End If
            If Not Request.QueryString("DocumentShopID") Is Nothing Then
                documentShopId = CInt(Request.QueryString("DocumentShopID"))
            End If
        End If

        strsql = "select AllowTranferWhenNoMaterialInStock from property"
        Try
            dtAllowTranferWhenNoMaterialInStock = objDB.List(strsql, objCnn)
            If dtAllowTranferWhenNoMaterialInStock.Rows.Count > 0 Then
                AllowTranferWhenNoMaterialInStock = CInt(dtAllowTranferWhenNoMaterialInStock.Rows(0)("AllowTranferWhenNoMaterialInStock"))
            End If
        Catch ex As Exception
            AllowTranferWhenNoMaterialInStock = 2
        End Try

        Dim listMaterialInStock As New List(Of MaterialTransferAndCurrentAmount_Data)

        ''************************* Get Document Detail ******************************
        If LoadNewDocument(documentShopId, documentId, 0, 0, errorMessage) Then

            ''*************** Check Material In Order And Approve ********************
            If docData.DocDetailList.Count > 0 Then
                ''**************** Check Approve Document ****************************
                If Not ApproveDocument(docData, errorMessage) Then
                    msgResponse.Text = errorMessage
                    Dim foundDocument As Boolean
                    CheckDocument(staffID, errorMessage, foundDocument, docData)

                    DisableButton(docData)
                    ShowReport(docData, FocusControl.Initail)
                Else
                    Response.Redirect("AddReduceStockAndCost_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                End If
            Else
                ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('" & msgCheckMaterial & "');", True)
            End If
        End If

    End Sub

    Protected Sub btnDelete_ServerClick(sender As Object, e As EventArgs) Handles btnDelete.ServerClick
        ' Browsers post the values of every checked "chk" box under one name, and Request.Form
        ' joins them with commas. For example, "5,9" becomes the array {5, 9} and "5" becomes {5}.
        ' With nothing checked, the array ends up with one element left at 0, so the delete call
        ' still runs, with ID 0.
        Dim checkedLines As String = ""
        Dim docDetailIds() As Integer
        Dim errorMessage As String = ""

        checkedLines = Request.Form("chk")
        Dim checkedItems As String()
        Dim i As Integer
        Dim foundDocument As Boolean

        If checkedLines <> "" Then
            If checkedLines.IndexOf(",") < 0 Then
                ' ReDim to -1 makes an empty array. Each ReDim Preserve to the current Length then
                ' grows it by one slot, which is filled from the posted text.
                ReDim docDetailIds(-1)
                ReDim Preserve docDetailIds(docDetailIds.Length)
                docDetailIds(docDetailIds.Length - 1) = checkedLines
            Else
                checkedItems = checkedLines.Split(","c)
                ReDim docDetailIds(-1)
                For i = 0 To checkedItems.Length - 1
                    ReDim Preserve docDetailIds(docDetailIds.Length)
                    docDetailIds(docDetailIds.Length - 1) = checkedItems(i)
                Next
            End If
        Else
            ReDim docDetailIds(-1)
            ReDim Preserve docDetailIds(docDetailIds.Length)
        End If

        ' Deletion runs only in Action 2 or 3, and both paths do the same thing. Success reloads
        ' the Action 2 view, and failure falls back to the staff member's working document with
        ' the error.
        If docDetailIds.Count > 0 Then
            ''******************** Delete Material ***********************
            If Request.QueryString("Action") = 2 Then
                If DeleteMaterialInDocDetail(docDetailIds, errorMessage) Then
                    Response.Redirect("AddReduceStockAndCost_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                Else
                    msgResponse.Text = errorMessage
                    CheckDocument(staffID, errorMessage, foundDocument, docData)

                    DisableButton(docData)
                    ShowReport(docData, FocusControl.Initail)
                End If
            ElseIf Request.QueryString("Action") = 3 Then
                If DeleteMaterialInDocDetail(docDetailIds, errorMessage) Then
                    Response.Redirect("AddReduceStockAndCost_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                Else
                    msgResponse.Text = errorMessage
                    CheckDocument(staffID, errorMessage, foundDocument, docData)

                    DisableButton(docData)
                    ShowReport(docData, FocusControl.Initail)
                End If
            End If
        End If

    End Sub

    Protected Sub ddlInv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlInv.SelectedIndexChanged
        ' Keeps the destination list in step with the newly chosen source inventory.
        ToShopInfo(0, CInt(ddlInv.SelectedValue))
    End Sub

    Protected Sub btnSearchRequestDocument_ServerClick(sender As Object, e As EventArgs) Handles btnSearchRequestDocument.ServerClick
        ' Opens the prefinish search in Action 4 with the selected source and destination
        ' inventories, so a document picked there can come back through Page_Load's Action 4 path.
        Dim scriptText As String = ""
        scriptText = scriptText & "window.open('SearchDocumentPrefinish.aspx?Action=4&RequestFormID=AddReduceStockAndCost_New&DocumentID=" & hdfDocumentID.Value & _
        "&DocumentShopID=" & hdfDocumentShopID.Value & "&selInvID=" & ddlInv.SelectedValue & "&selToInvID=" & ddlToInv.SelectedValue & pms_url & "','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", scriptText, True)
    End Sub

    Protected Sub btnPrint_ServerClick(sender As Object, e As EventArgs) Handles btnPrint.ServerClick
        ' Opens the transfer report for this document and the selected source inventory.
        Dim scriptText As String = ""
        Dim reportflag As Integer = 1
        scriptText = scriptText & "window.open('Report/CRReportTransferDocument.aspx?viewRPT=1&DocumentID=" & hdfDocumentID.Value & _
             "&DocumentShopID=" & hdfDocumentShopID.Value & "&selInvID=" & ddlInv.SelectedValue & pms_url & "','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", scriptText, True)
    End Sub

    Protected Sub btnSearchMaterial_ServerClick(sender As Object, e As EventArgs) Handles btnSearchMaterial.ServerClick
        ' The material search popup carries the current Action so it can return to the same mode.
        ' The selMaterial and MaterialCode values it brings back are read by ShowReport.
        If checkConHQ Then
            Dim scriptText As String = ""
            scriptText = scriptText & "window.open('SearchMaterials.aspx?Action=" & Request.QueryString("Action") & "&RequestFormID=AddReduceStockAndCost_New&DocumentID=" & hdfDocumentID.Value & _
            "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & "','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"
            Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", scriptText, True)
        End If
    End Sub

    Protected Sub btnCreateDocumentfromTemplate_ServerClick(sender As Object, e As EventArgs) Handles btnCreateDocumentfromTemplate.ServerClick
        ' Opens the summary page with Load=4 for this document and inventory 1, in a smaller
        ' window than the other popups.
        Dim scriptText As String = ""

        scriptText = scriptText & "window.open('SummaryAddReduceStockAndCost_New.aspx?Load=4&DocumentID=" & hdfDocumentID.Value & _
           "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & "&selInvID=1','_blank','location=1,status=1,scrollbars=1,width=800,height=600')"
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", scriptText, True)

    End Sub
End Class
