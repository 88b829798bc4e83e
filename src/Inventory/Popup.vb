Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports ClsWebInventory

''' <summary>A popup of the adjustment page: a table of rows, where a pick sends the page that opened the popup to
''' RequestFormID.aspx with every parameter the popup was given, some of them set by the pick, and closes the popup.</summary>
Public MustInherit Class Inventory_Popup
    Inherits System.Web.UI.Page

    Protected WithEvents txtSearch As TextBox
    Protected WithEvents lbResult As Label
    Protected objDB As New CDBUtil
    Protected objCnn As MySqlConnection
    Private ReadOnly rows As New StringBuilder

    Protected MustOverride Function Headers() As String()
    Protected MustOverride Sub AddRows()

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Not User.Identity.IsAuthenticated Then Response.Redirect("../logout.aspx")
        objCnn = objDB.EstablishConnection
        AddRows()
        If rows.Length = 0 Then
            lbResult.Text = If(Request.QueryString("LangID") = "2", "ไม่พบข้อมูล", "No data found")
        Else
            lbResult.Text = "<table class=""grid""><tr><th>" & String.Join("</th><th>", Headers()) & "</th></tr>" & rows.ToString & "</table>"
        End If
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
        If objCnn IsNot Nothing Then objCnn.Close()
    End Sub

    ''' <summary>The text typed in the search box, as a LIKE pattern.</summary>
    Protected Function SearchPattern() As String
        Return "%" & txtSearch.Text.Trim & "%"
    End Function

    ''' <summary>The page that opened the popup, with the parameters given to the popup and these name, value pairs.</summary>
    Protected Function PickUrl(ParamArray ByVal pairs() As Object) As String
        Dim query As Specialized.NameValueCollection = HttpUtility.ParseQueryString(Request.QueryString.ToString)
        For i = 0 To pairs.Length - 1 Step 2
            query(CStr(pairs(i))) = CStr(pairs(i + 1))
        Next
        Return Request.QueryString("RequestFormID") & ".aspx?" & query.ToString
    End Function

    ''' <summary>A row of encoded cells; with a pick URL, the first cell is the pick.</summary>
    Protected Sub AddRow(ByVal pickUrl As String, ParamArray ByVal cells() As Object)
        rows.Append("<tr>")
        For i = 0 To cells.Length - 1
            Dim cell As String = HttpUtility.HtmlEncode(cells(i))
            If i = 0 And pickUrl IsNot Nothing Then
                cell = "<a href=""#"" onclick=""" & HttpUtility.HtmlAttributeEncode("window.opener.location='" & HttpUtility.JavaScriptStringEncode(pickUrl) &
                       "';window.close();return false;") & """>" & cell & "</a>"
            End If
            rows.Append("<td>" & cell & "</td>")
        Next
        rows.Append("</tr>")
    End Sub

    ''' <summary>The documents of DocumentTypeID (@p0) and inventory (@p1) that fit the condition, newest first; a pick
    ''' opens the document with the action.</summary>
    Protected Sub AddDocuments(ByVal action As Integer, ByVal condition As String, ParamArray ByVal values() As Object)
        Dim status As List(Of ListItem_Data) = Documents.Status(CInt(Request.QueryString("LangID")))
        For Each row As DataRow In objDB.List("SELECT DocumentID, ShopID, DocumentStatus, DocumentNumber, DocumentDate, IFNULL(DocumentNote, '') FROM document" &
                                              " WHERE DocumentTypeID = @p0 AND InventoryID = @p1 AND " & condition & " ORDER BY DocumentDate DESC, DocumentID DESC", objCnn, values).Rows
            AddRow(PickUrl("Action", action, "DocumentID", row(0), "DocumentShopID", row(1), "DocumentStatus", row(2), "RefDocumentShopID", row(1)),
                   row(3), CDate(row(4)).ToString("dd/MM/yyyy"), status.Find(Function(s) s.Value = CInt(row(2))).Text, row(5))
        Next
    End Sub
End Class

Public Class Inventory_SearchDocument
    Inherits Inventory_Popup

    Protected Overrides Function Headers() As String()
        Return {"Document No.", "Date", "Status", "Note"}
    End Function

    Protected Overrides Sub AddRows()
        AddDocuments(1, "DocumentNumber LIKE @p2", Request.QueryString("DocumentTypeID"), Request.QueryString("InvenID"), SearchPattern())
    End Sub
End Class

Public Class Inventory_SearchDocumentPrefinish
    Inherits Inventory_SearchDocument

    Protected Overrides Sub AddRows()
        AddDocuments(4, "DocumentStatus = 2", Request.QueryString("RequestDocumentTypeID"), Request.QueryString("selInvID"))
    End Sub
End Class

Public Class Inventory_SearchMaterials
    Inherits Inventory_Popup

    Protected Overrides Function Headers() As String()
        Return {"Code", "Material Name"}
    End Function

    Protected Overrides Sub AddRows()
        For Each row As DataRow In objDB.List("SELECT MaterialCode, MaterialName FROM materials WHERE MaterialCode LIKE @p0 OR MaterialName LIKE @p0 ORDER BY MaterialCode", objCnn, SearchPattern()).Rows
            AddRow(PickUrl("selMaterial", 1, "MaterialCode", row(0)), row(0), row(1))
        Next
    End Sub
End Class

''' <summary>The materials of a document: the stock and total cost each line started from, and the adjusted amount and cost.</summary>
Public Class Inventory_SummaryAddReduceStockAndCost_New
    Inherits Inventory_Popup

    Protected Overrides Function Headers() As String()
        Return {"Code", "Material Name", "Unit", "Stock", "Cost", "Adjust Qty.", "Adjust Cost"}
    End Function

    Protected Overrides Sub AddRows()
        For Each row As DataRow In objDB.List("SELECT m.MaterialCode, m.MaterialName, u.UnitLargeName, CONCAT(FORMAT(-h.ProductAmount, 2), ' ', hu.UnitLargeName)," &
                                              " -h.ProductNetPrice, c.ProductAmount, c.ProductNetPrice FROM docdetail c" &
                                              " JOIN docdetail h ON h.DocumentID = c.DocumentID AND h.ShopID = c.ShopID AND h.DocDetailID = c.AdjustLinkGroup" &
                                              " JOIN materials m ON m.MaterialID = c.ProductID JOIN unitlarge u ON u.UnitLargeID = c.UnitID JOIN unitlarge hu ON hu.UnitLargeID = h.UnitID" &
                                              " WHERE c.DocumentID = @p0 AND c.ShopID = @p1 AND c.DocDetailID <> c.AdjustLinkGroup ORDER BY c.DocDetailID",
                                              objCnn, Request.QueryString("DocumentID"), Request.QueryString("DocumentShopID")).Rows
            AddRow(Nothing, row(0), row(1), row(2), row(3), CDec(row(4)).ToString("###0.00"), CDec(row(5)).ToString("###0.00"), CDec(row(6)).ToString("###0.00"))
        Next
    End Sub
End Class
