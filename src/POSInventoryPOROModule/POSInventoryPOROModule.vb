Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports ClsWebInventory

Namespace POSInventoryPOROModule
    ''' <summary>Documents of one staff at one inventory: the role's rights, the document's life (working 0, saved 1,
    ''' approved 2, cancelled 99) and its lines, numbered 1..N.</summary>
    Public Class POSInventoryPOROModule
        Private ReadOnly objDB As CDBUtil
        Private ReadOnly objCnn As MySqlConnection
        Private ReadOnly staffID As Integer
        Private ReadOnly inventoryID As Integer

        ''' <summary>
        ''' These rights stay False when the staff has no row joined to a role, so such a staff can
        ''' do none of the three actions.
        ''' </summary>
        Public ReadOnly StaffCanPODocument As Boolean
        Public ReadOnly StaffCanApproveDocument As Boolean
        Public ReadOnly StaffCanCancelDocument As Boolean

        Public Sub New(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByVal inventoryID As Integer, ByVal langID As Integer)
            Me.objDB = objDB
            Me.objCnn = objCnn
            Me.staffID = staffID
            Me.inventoryID = inventoryID
            ' langID is not used. Rights are read once here and are not refreshed while the object
            ' lives.
            Dim dt As DataTable = objDB.List("SELECT r.StaffCanPODocument, r.StaffCanApproveDocument, r.StaffCanCancelDocument FROM staffs s" &
                                             " JOIN staffrole r ON r.StaffRoleID = s.StaffRoleID WHERE s.StaffID = @p0", objCnn, staffID)
            If dt.Rows.Count > 0 Then
                StaffCanPODocument = CBool(dt.Rows(0)(0))
                StaffCanApproveDocument = CBool(dt.Rows(0)(1))
                StaffCanCancelDocument = CBool(dt.Rows(0)(2))
            End If
        End Sub

        ''************** Inventories *****************
        Public Sub ListInventoryName(ByVal staffRoleID As Integer, ByVal documentTypeID As Integer, ByRef listInventory As List(Of ListInventory_Data), ByRef resultText As String)
            Dim shopList As New List(Of Shop_Data)
            ' InventoryDefault never sets resultText, so it is returned to the caller unchanged.
            ' documentTypeID is not used.
            Shops.InventoryDefault(objDB, objCnn, staffRoleID, shopList, resultText)
            AddInventories(shopList, listInventory)
        End Sub

        Public Sub ListInventoryViewForSelectInventory(ByVal fromInventoryID As Integer, ByVal documentTypeID As Integer, ByRef listInventory As List(Of ListInventory_Data), ByRef resultText As String)
            ' 0 is passed as the role, and GetToInventoryView ignores the role anyway.
            ' documentTypeID is not used.
            AddInventories(Shops.GetToInventoryView(objDB, objCnn, fromInventoryID, 0), listInventory)
        End Sub

        ''' <summary>
        ''' listInventory is passed ByVal, but the List reference is shared. The caller therefore
        ''' sees the appended items.
        ''' </summary>
        Private Shared Sub AddInventories(ByVal shopList As List(Of Shop_Data), ByVal listInventory As List(Of ListInventory_Data))
            For Each shop In shopList
                listInventory.Add(New ListInventory_Data With {.InventoryID = shop.ProductLevelID, .InventoryName = shop.ProductLevelName})
            Next
        End Sub

        ''************** Documents *****************
        ''' <summary>The staff's latest working document of the type; none: an empty document of this inventory.</summary>
        Public Function SearchWorkingDocumentForThisStaff(ByVal staffID As Integer, ByVal documentTypeID As Integer, ByRef foundDocument As Boolean, ByRef docData As Document_Data, ByRef resultText As String) As Boolean
            ' The staffID parameter, not the field, picks the staff. The search is not limited to
            ' this inventory. The newest InsertDate wins, and ties go to the higher DocumentID.
            Dim dt As DataTable = objDB.List("SELECT DocumentID, ShopID FROM document WHERE InsertStaffID = @p0 AND DocumentTypeID = @p1 AND DocumentStatus = 0" &
                                             " ORDER BY InsertDate DESC, DocumentID DESC LIMIT 1", objCnn, staffID, documentTypeID)
            foundDocument = dt.Rows.Count > 0
            If Not foundDocument Then
                ' When nothing is found, the document has DocumentID 0 and status -1, with shop
                ' and inventory set to the module's inventory. The method still returns True; only
                ' foundDocument tells the two cases apart.
                docData = New Document_Data With {.DocumentShopID = inventoryID, .DocumentInventoryID = inventoryID}
                Return True
            End If
            Return LoadDocumentDetail(CInt(dt.Rows(0)(0)), CInt(dt.Rows(0)(1)), False, 0, 0, docData, resultText)
        End Function

        Public Function AddReduce_NewDocument(ByVal documentTypeID As Integer, ByVal inventoryID As Integer, ByRef docData As Document_Data, ByRef resultText As String) As Boolean
            ' The inventoryID parameter shadows the field and fills both ShopID and InventoryID
            ' through @p0. The new document starts as working (0), dated today, with ToInventoryID
            ' 0.
            objDB.sqlExecute("INSERT INTO document (ShopID, DocumentTypeID, DocumentDate, DocumentStatus, InventoryID, ToInventoryID, InsertStaffID, InsertDate)" &
                             " VALUES (@p0, @p1, @p2, 0, @p0, 0, @p3, NOW())", objCnn, inventoryID, documentTypeID, Date.Today, staffID)
            ' LAST_INSERT_ID is kept per connection. It must run on the same objCnn straight after
            ' the INSERT, or it returns another row's id.
            Dim documentID As Integer = CInt(objDB.List("SELECT LAST_INSERT_ID()", objCnn).Rows(0)(0))
            ' The number is the type's header followed by the id padded to six digits, so id 42
            ' gives the header followed by "000042". MySQL's LPAD cuts ids longer than six digits
            ' down to six characters.
            objDB.sqlExecute("UPDATE document d JOIN documenttype t ON t.DocumentTypeID = d.DocumentTypeID" &
                             " SET d.DocumentNumber = CONCAT(t.DocumentTypeHeader, LPAD(d.DocumentID, 6, '0')) WHERE d.DocumentID = @p0", objCnn, documentID)
            Return LoadDocumentDetail(documentID, inventoryID, False, 0, 0, docData, resultText)
        End Function

        ''' <summary>The header, its type name and its lines; gaps left by deleted lines are closed first.</summary>
        Public Function LoadDocumentDetail(ByVal documentID As Integer, ByVal shopID As Integer, ByVal fromOldDocument As Boolean, ByVal oldDocumentID As Integer, ByVal oldShopID As Integer, ByRef docData As Document_Data, ByRef resultText As String) As Boolean
            ' The LEFT JOIN lets a document with an unknown type load with an empty type name.
            ' fromOldDocument, oldDocumentID and oldShopID are not read in this method.
            Dim dt As DataTable = objDB.List("SELECT d.DocumentID, d.ShopID, IFNULL(t.DocumentTypeName, ''), IFNULL(d.DocumentNumber, ''), d.DocumentDate, d.DueDate, d.DocumentStatus," &
                                             " d.InventoryID, IFNULL(d.DocumentNote, ''), IFNULL(d.InsertStaffID, 0), IFNULL(d.UpdateStaffID, 0), IFNULL(d.ApproveStaffID, 0), IFNULL(d.CancelStaffID, 0)" &
                                             " FROM document d LEFT JOIN documenttype t ON t.DocumentTypeID = d.DocumentTypeID WHERE d.DocumentID = @p0 AND d.ShopID = @p1", objCnn, documentID, shopID)
            If dt.Rows.Count = 0 Then
                resultText = "Document not found"
                Return False
            End If
            Dim row As DataRow = dt.Rows(0)
            docData = New Document_Data With {.DocumentID = CInt(row(0)), .DocumentShopID = CInt(row(1)), .DocumentTypeName = CStr(row(2)), .DocumentNumber = CStr(row(3)),
                                              .DocumentDate = CDate(row(4)), .DocumentStatus = CInt(row(6)), .DocumentInventoryID = CInt(row(7)), .DocumentNote = CStr(row(8)),
                                              .InsertStaffID = CInt(row(9)), .UpdateStaffID = CInt(row(10)), .ApproveDocStaffID = CInt(row(11)), .CancelStaffID = CInt(row(12))}
            ' DueDate is set only when the column is not NULL; otherwise it keeps the Nothing
            ' default.
            If Not IsDBNull(row(5)) Then docData.DueDate = CDate(row(5))

            Dim linesSql As String = "SELECT dd.DocDetailID, IFNULL(dd.AdjustLinkGroup, 0), dd.ProductID, m.MaterialCode, m.MaterialName, dd.UnitID, u.UnitLargeName," &
                                     " dd.ProductAmount, dd.ProductNetPrice, IFNULL(dd.ExtraText1, ''), IFNULL(dd.ExtraText2, '') FROM docdetail dd" &
                                     " LEFT JOIN materials m ON m.MaterialID = dd.ProductID LEFT JOIN unitlarge u ON u.UnitLargeID = dd.UnitID" &
                                     " WHERE dd.DocumentID = @p0 AND dd.ShopID = @p1 ORDER BY dd.DocDetailID"
            ' Lines are read in DocDetailID order, so a row's position gives the number it should
            ' carry.
            Dim lines As DataTable = objDB.List(linesSql, objCnn, documentID, shopID)
            Dim renumbered As Boolean = False
            For lineNo = 1 To lines.Rows.Count
                Dim oldID As Object = lines.Rows(lineNo - 1)(0)
                ' Each line whose id differs from its position is moved to that position. For ids
                ' 1, 3, 4, the 3 becomes 2 and the 4 becomes 3. The id is updated before the
                ' group, so a head line (id equal to group) moves both and stays a head. Lines
                ' that pointed at the old id follow it to the new one.
                If CInt(oldID) <> lineNo Then
                    objDB.sqlExecute("UPDATE docdetail SET DocDetailID = @p3 WHERE DocDetailID = @p2 AND DocumentID = @p0 AND ShopID = @p1", objCnn, documentID, shopID, oldID, lineNo)
                    objDB.sqlExecute("UPDATE docdetail SET AdjustLinkGroup = @p3 WHERE AdjustLinkGroup = @p2 AND DocumentID = @p0 AND ShopID = @p1", objCnn, documentID, shopID, oldID, lineNo)
                    renumbered = True
                End If
            Next
            ' The lines are read again only when ids changed, so the list below holds the numbers
            ' now stored.
            If renumbered Then lines = objDB.List(linesSql, objCnn, documentID, shopID)

            For Each line As DataRow In lines.Rows
                ' ToString is used on the LEFT JOINed code and names, so a missing material or
                ' unit gives empty text. CInt on a NULL UnitID would still throw.
                docData.DocDetailList.Add(New DocDetail_Data With {.DocDetailID = CInt(line(0)), .AdjustLinkGroup = CInt(line(1)), .MaterialID = CInt(line(2)),
                                          .MaterialCode = line(3).ToString, .MaterialName = line(4).ToString, .UnitID = CInt(line(5)), .UnitName = line(6).ToString,
                                          .Amount = CDec(line(7)), .MaterialNetPrice = CDec(line(8)), .ExtraText1 = CStr(line(9)), .ExtraText2 = CStr(line(10))})
            Next
            Return True
        End Function

        Public Function SaveTransferOrRequestDocumentDataIntoDB(ByVal docData As Document_Data, ByVal inventoryID As Integer, ByVal toInventoryID As Integer, ByVal documentDate As Date,
                                                                ByVal note As String, ByVal dueDate As Date, ByVal invoiceRef As String, ByRef resultText As String) As Boolean
            ' The WHERE clause lets only a working or saved document become saved (1). An approved
            ' or cancelled one matches no row, so Changed returns False with the refusal. A
            ' dueDate of Nothing is stored as NULL. docData itself is not updated.
            Return Changed(objDB.sqlExecute("UPDATE document SET DocumentStatus = 1, InventoryID = @p2, ToInventoryID = @p3, DocumentDate = @p4, DueDate = @p5, DocumentNote = @p6," &
                                            " InvoiceRef = @p7, UpdateStaffID = @p8, UpdateDate = NOW() WHERE DocumentID = @p0 AND ShopID = @p1 AND DocumentStatus IN (0, 1)",
                                            objCnn, docData.DocumentID, docData.DocumentShopID, inventoryID, toInventoryID, documentDate.Date,
                                            If(dueDate = Nothing, CObj(DBNull.Value), dueDate.Date), note, invoiceRef, staffID),
                           "Only a working or saved document can be saved", resultText)
        End Function

        Public Function Document_CheckValidDateForApproveDocument(ByVal docData As Document_Data, ByRef newDocumentDate As Date, ByRef resultText As String) As Boolean
            ' Only the date parts are compared, so a document dated today passes. On refusal,
            ' newDocumentDate is left untouched.
            If docData.DocumentDate.Date > Date.Today Then
                resultText = "The document date is after today"
                Return False
            End If
            newDocumentDate = docData.DocumentDate
            Return True
        End Function

        Public Function ApproveDirectRODocumentData(ByVal docData As Document_Data, ByVal documentDate As Date, ByRef resultText As String) As Boolean
            ' The status = 1 condition makes approval happen once. A second call, or a call on a
            ' working document, changes no row and gets the refusal. This is the status that
            ' CreateDummyCurrentStockAddCostByMaterial counts as stock.
            If Not Changed(objDB.sqlExecute("UPDATE document SET DocumentStatus = 2, DocumentDate = @p2, ApproveStaffID = @p3, ApproveDate = NOW()" &
                                            " WHERE DocumentID = @p0 AND ShopID = @p1 AND DocumentStatus = 1", objCnn, docData.DocumentID, docData.DocumentShopID, documentDate.Date, staffID),
                           "Only a saved document can be approved", resultText) Then Return False
            ' docData is changed only after the row was updated, which keeps memory in step with
            ' the table. ApproveDate is not copied here.
            docData.DocumentStatus = 2
            docData.DocumentDate = documentDate
            docData.ApproveDocStaffID = staffID
            Return True
        End Function

        Public Function CancelDocument(ByVal docData As Document_Data, ByRef resultText As String) As Boolean
            ' This overload cancels in the name of the staff this module was built for.
            Return CancelDocument(docData, staffID, resultText)
        End Function

        Public Function CancelDocument(ByVal docData As Document_Data, ByVal cancelStaffID As Integer, ByRef resultText As String) As Boolean
            ' Working, saved and approved documents can all be cancelled. Once an approved
            ' document becomes 99, the stock query no longer counts its lines. A document that is
            ' already cancelled matches no row.
            If Not Changed(objDB.sqlExecute("UPDATE document SET DocumentStatus = 99, CancelStaffID = @p2, CancelDate = NOW() WHERE DocumentID = @p0 AND ShopID = @p1 AND DocumentStatus IN (0, 1, 2)",
                                            objCnn, docData.DocumentID, docData.DocumentShopID, cancelStaffID), "This document is already cancelled", resultText) Then Return False
            docData.DocumentStatus = 99
            docData.CancelStaffID = cancelStaffID
            Return True
        End Function

        Private Shared Function Changed(ByVal rows As Integer, ByVal refusal As String, ByRef resultText As String) As Boolean
            ' A zero row count means the WHERE clause's status check refused the change.
            ' resultText is written only in that case.
            If rows = 0 Then resultText = refusal
            Return rows > 0
        End Function

        ''************** Materials and lines *****************
        ''' <summary>The material of the code, with the amount and unit that the document already holds of it.</summary>
        Public Sub Material_GetMaterialByCode(ByVal materialCode As String, ByVal docData As Document_Data, ByRef materialList As List(Of ListMaterialDetail_Data), ByRef resultText As String)
            ' Each material with this code gets its own entry. Within the document, the last line
            ' of that material that is not a group head supplies the amount and unit. If no line
            ' matches, they stay 0.
            For Each row As DataRow In objDB.List("SELECT MaterialID, MaterialName FROM materials WHERE MaterialCode = @p0", objCnn, materialCode).Rows
                Dim material As New ListMaterialDetail_Data With {.MaterialID = CInt(row(0)), .MaterialName = CStr(row(1))}
                For Each line In docData.DocDetailList
                    If line.MaterialID = material.MaterialID And line.DocDetailID <> line.AdjustLinkGroup Then
                        material.AddAmount = line.Amount
                        material.AddUnitLargeID = line.UnitID
                    End If
                Next
                materialList.Add(material)
            Next
            ' "No Data" is set only when the caller's list ends up empty, so a list that already
            ' held items never gets it.
            If materialList.Count = 0 Then resultText = "No Data"
        End Sub

        Public Function GetMaterialUnitNameForAddUpdateDocDetail(ByVal docData As Document_Data, ByVal editDocDetailID As Integer, ByVal materialID As Integer, ByVal isTransfer As Boolean, ByVal shopID As Integer) As List(Of MaterialUnitForDocDetail_Data)
            Dim result As New List(Of MaterialUnitForDocDetail_Data)
            ' Units are ordered by base-unit factor, UnitSmallRatio / UnitLargeRatio, so the
            ' smallest unit comes first. editDocDetailID, isTransfer, shopID and docData are not
            ' used.
            For Each row As DataRow In objDB.List("SELECT mu.UnitLargeID, u.UnitLargeName, mu.UnitLargeRatio, mu.UnitSmallRatio, mu.IsDefault, mu.DefaultPrice FROM materialunit mu" &
                                                  " JOIN unitlarge u ON u.UnitLargeID = mu.UnitLargeID WHERE mu.MaterialID = @p0 ORDER BY mu.UnitSmallRatio / mu.UnitLargeRatio", objCnn, materialID).Rows
                result.Add(New MaterialUnitForDocDetail_Data With {.UnitLargeID = CInt(row(0)), .UnitLargeName = CStr(row(1)), .UnitLargeRatio = CDec(row(2)),
                                                                    .UnitSmallRatio = CDec(row(3)), .IsDefault = CBool(row(4)), .DefaultPrice = CDec(row(5))})
            Next
            Return result
        End Function

        Public Function CalculateMaterialTotalPrice(ByVal amount As Decimal, ByVal pricePerUnit As Decimal, ByVal discountAmount As Decimal, ByVal isDiscountPercent As Boolean, ByVal discountPercent As Decimal) As Decimal
            ' With a percent, amount 3 at price 10 and 5 percent gives 30 - 1.5 = 28.5 and ignores
            ' discountAmount. Without a percent, a discountAmount of 2 gives 28.
            Dim total As Decimal = amount * pricePerUnit
            If isDiscountPercent Then Return total - total * discountPercent / 100
            Return total - discountAmount
        End Function

        ''' <summary>Adds line N + 1 to a saved document.</summary>
        Public Function AddDocDetailForRODocument(ByVal docData As Document_Data, ByVal materialID As Integer, ByVal amount As Decimal, ByVal unitID As Integer, ByVal pricePerUnit As Decimal,
                                                  ByVal discountAmount As Decimal, ByVal discountPercent As Decimal, ByVal vatType As Integer, ByRef resultText As String) As Boolean
            ' Lines can only be added to a saved document (status 1).
            If Not LinesCanChange(docData, resultText) Then Return False
            ' The new id is Count + 1. This holds only while docData's lines are the stored 1..N,
            ' as LoadDocumentDetail leaves them.
            Dim line As New DocDetail_Data With {.DocDetailID = docData.DocDetailList.Count + 1, .MaterialID = materialID, .UnitID = unitID, .Amount = amount,
                                                 .MaterialNetPrice = CalculateMaterialTotalPrice(amount, pricePerUnit, discountAmount, discountPercent <> 0, discountPercent)}
            ' ProductDiscount stores the percent and ProductDiscountAmount stores the amount.
            ' AdjustLinkGroup 0 marks an ordinary line, not a group head.
            objDB.sqlExecute("INSERT INTO docdetail (DocDetailID, DocumentID, ShopID, ProductID, UnitID, ProductAmount, ProductPricePerUnit, ProductDiscount, ProductDiscountAmount," &
                             " ProductNetPrice, ProductVATType, AdjustLinkGroup) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, 0)", objCnn,
                             line.DocDetailID, docData.DocumentID, docData.DocumentShopID, materialID, unitID, amount, pricePerUnit, discountPercent, discountAmount, line.MaterialNetPrice, vatType)
            ' The line is added to memory only after the INSERT, and without its material code or
            ' names.
            docData.DocDetailList.Add(line)
            Return True
        End Function

        Public Function UpdateDocDetailForRODocument(ByVal docData As Document_Data, ByVal indexList As Integer, ByVal materialID As Integer, ByVal amount As Decimal, ByVal unitID As Integer, ByVal pricePerUnit As Decimal,
                                                     ByVal discountAmount As Decimal, ByVal discountPercent As Decimal, ByVal vatType As Integer, ByRef resultText As String) As Boolean
            If Not LinesCanChange(docData, resultText) Then Return False
            ' indexList selects the line by its position in DocDetailList; an out-of-range index
            ' throws. Only the table changes, and the in-memory line keeps its old values until
            ' the document is reloaded.
            objDB.sqlExecute("UPDATE docdetail SET ProductID = @p3, UnitID = @p4, ProductAmount = @p5, ProductPricePerUnit = @p6, ProductDiscount = @p7, ProductDiscountAmount = @p8," &
                             " ProductNetPrice = @p9, ProductVATType = @p10 WHERE DocDetailID = @p0 AND DocumentID = @p1 AND ShopID = @p2", objCnn,
                             docData.DocDetailList(indexList).DocDetailID, docData.DocumentID, docData.DocumentShopID, materialID, unitID, amount, pricePerUnit, discountPercent, discountAmount,
                             CalculateMaterialTotalPrice(amount, pricePerUnit, discountAmount, discountPercent <> 0, discountPercent), vatType)
            Return True
        End Function

        Public Function AddDocDetailForTransferRequest(ByVal docData As Document_Data, ByVal materialID As Integer, ByVal amount As Decimal, ByVal unitID As Integer, ByRef resultText As String) As Boolean
            ' Transfer and request lines carry no price, discount or VAT type, so their net price
            ' is 0.
            Return AddDocDetailForRODocument(docData, materialID, amount, unitID, 0, 0, 0, 0, resultText)
        End Function

        Public Function UpdateDocDetailForTransferRequest(ByVal docData As Document_Data, ByVal indexList As Integer, ByVal materialID As Integer, ByVal amount As Decimal, ByVal unitID As Integer, ByRef resultText As String) As Boolean
            Return UpdateDocDetailForRODocument(docData, indexList, materialID, amount, unitID, 0, 0, 0, 0, resultText)
        End Function

        Private Shared Function LinesCanChange(ByVal docData As Document_Data, ByRef resultText As String) As Boolean
            ' Only status 1 allows changes to lines; working, approved and cancelled documents are
            ' refused.
            If docData.DocumentStatus = 1 Then Return True
            resultText = "Lines change only on a saved document"
            Return False
        End Function

        ''' <summary>False, listing them, when the document takes more of a material than the inventory holds.</summary>
        Public Function CheckMaterialInStockEnoughForTransferDocument(ByVal docData As Document_Data, ByRef listMaterial As List(Of MaterialTransferAndCurrentAmount_Data)) As Boolean
            ' Each material's lines are summed in its base unit across all units used. A line
            ' whose unit has no materialunit row for that material drops out of the join.
            For Each row As DataRow In objDB.List("SELECT dd.ProductID, SUM(dd.ProductAmount * mu.UnitSmallRatio / mu.UnitLargeRatio) FROM docdetail dd" &
                                                  " JOIN materialunit mu ON mu.MaterialID = dd.ProductID AND mu.UnitLargeID = dd.UnitID" &
                                                  " WHERE dd.DocumentID = @p0 AND dd.ShopID = @p1 GROUP BY dd.ProductID", objCnn, docData.DocumentID, docData.DocumentShopID).Rows
                ' The stock comes from approved documents of the document's inventory dated up to
                ' today, of any type.
                Dim stock As DataTable = Documents.CreateDummyCurrentStockAddCostByMaterial(objDB, objCnn, Date.Today, Date.Today, docData.DocumentInventoryID, CInt(row(0)))
                ' A material with no approved lines counts as 0 in stock.
                Dim current As Decimal = If(stock.Rows.Count > 0, CDec(stock.Rows(0)("qty")), 0D)
                ' Only a strict excess is listed: taking 10 against a stock of 8 adds (10, 8),
                ' while taking 8 passes.
                If CDec(row(1)) > current Then
                    listMaterial.Add(New MaterialTransferAndCurrentAmount_Data With {.MaterialID = CInt(row(0)), .TransferAmount = CDec(row(1)), .CurrentAmount = current})
                End If
            Next
            ' Entries already in the caller's list also make the result False.
            Return listMaterial.Count = 0
        End Function
    End Class
End Namespace
