Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace ClsWebInventory
    Public Class Documents
        ''' <summary>The button disables itself when clicked; the post back that it renders after this still goes.</summary>
        Public Shared Sub ClickOnceButton(ByVal page As Page, ByVal button As HtmlButton)
            button.Attributes("onclick") = "this.disabled=true;"
        End Sub

        Public Shared Function Status(ByVal langID As Integer) As List(Of ListItem_Data)
            Dim texts As String() = If(langID = 2, {"กำลังทำงาน", "บันทึก", "อนุมัติ", "ยกเลิก"}, {"Working", "Saved", "Approved", "Cancelled"})
            Dim values As Integer() = {0, 1, 2, 99}
            Dim result As New List(Of ListItem_Data)
            For i = 0 To values.Length - 1
                result.Add(New ListItem_Data With {.Value = values(i), .Text = texts(i)})
            Next
            Return result
        End Function

        ''' <summary>One row (productid, qty, netprice) for the material: the inventory's stock in the material's base unit
        ''' and its total cost, from the lines of approved documents dated up to toDate.</summary>
        Public Shared Function CreateDummyCurrentStockAddCostByMaterial(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal fromDate As Date, ByVal toDate As Date, ByVal shopID As Integer, ByVal materialID As Integer) As DataTable
            Return objDB.List("SELECT dd.ProductID AS productid, SUM(dd.ProductAmount * mu.UnitSmallRatio / mu.UnitLargeRatio) AS qty, SUM(dd.ProductNetPrice) AS netprice" &
                              " FROM docdetail dd JOIN document d ON d.DocumentID = dd.DocumentID AND d.ShopID = dd.ShopID" &
                              " JOIN materialunit mu ON mu.MaterialID = dd.ProductID AND mu.UnitLargeID = dd.UnitID" &
                              " WHERE d.DocumentStatus = 2 AND d.InventoryID = @p0 AND d.DocumentDate <= @p1 AND dd.ProductID = @p2 GROUP BY dd.ProductID",
                              objCnn, shopID, toDate.Date, materialID)
        End Function
    End Class
End Namespace
