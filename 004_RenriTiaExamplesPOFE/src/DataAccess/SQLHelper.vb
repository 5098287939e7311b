Option Explicit On
Option Strict On

Imports System
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports RenriTia.Examples.POFE.POFEEntity

Namespace DataAccess
	
	''' <summary>
	''' Holds only SQL text. Callers bind parameters by the @ names used here, so renaming a
	''' placeholder means renaming the matching SqlParameter too.
	''' </summary>
	Public Class SQLHelper
		
		''' <summary>
		''' Private constructor, so the class is used only through its Shared properties.
		''' </summary>
		Private Sub New()
		End Sub
		
#Region " Shared Methods Starts Here "
		
		Public Shared ReadOnly Property SQLCreatePatient() As String
			Get
				Dim strSQL As String
				' The column list and VALUES list pair up by position, so PatientId takes @patId.
				' Unlike DrugMaster, the caller supplies this key, so a duplicate id is handled by
				' the table, not by this text.
				strSQL = "INSERT INTO PatientMaster " & _
						 "(PatientId, Name, InsuranceProvider, PhysicianName " & _
						 ") VALUES " & _
						 "(@patId, @patName, @patInsuranceProvider, " & _
						 "@patPhysicianName)"
				' A new but identical string is built on every read, so no shared state can change
				' between calls.
				Return strSQL
			End Get
		End Property
		
		''' <summary>
		''' DrugId is not inserted, yet SQLGetAllDrug reads it and SQLModifyDrug and SQLDeleteDrug
		''' use it as the key, so its value comes from the table definition.
		''' </summary>
		Public Shared ReadOnly Property SQLCreateDrug() As String
			Get
				Dim strSQL As String
				' There are twelve columns and twelve placeholders, matched by position. Adding a
				' column means adding its placeholder at the same spot, or every later value lands
				' in the wrong column.
				strSQL = "INSERT INTO DrugMaster " & _
						"(DrugName, ChemicalName, Manufacturer, GTIN, NDC, LotNo, " & _
						"ExpDate, DosageForm, IntakeInstr, DrugStrength, " & _
						"MaxQtyPerBottle, Dispenser " & _
						") VALUES " & _
						"(@drugName, @drugChemicalName, @drugManufacturer, @drugGtin, @drugNdc, @drugLotNo, " & _
                        "@drugExpDate, @drugDosageForm, @drugIntakeInstr, @drugDrugStrength, @maxQtyPerBottle, @drugDispenser" & _
						")"
				Return strSQL
			End Get
		End Property
		
		''' <summary>
		''' Only PatientId is written. OrderId and OrderDate are read back by SQLGetAllOrderMaster,
		''' so their values come from the table definition.
		''' </summary>
		Public Shared ReadOnly Property SQLCreateOrderMaster() As String
			Get
				Dim strSQL As String
				' With only PatientId listed, the new row's OrderId is not returned by this
				' statement, and the caller needs it for SQLCreateOrderDetail's @orderId.
				strSQL = "INSERT INTO OrderMaster " & _
						"(PatientId " & _
						") VALUES " & _
						"(@patId" & _
						")"
				Return strSQL
			End Get
		End Property
		
		''' <summary>
		''' Status is not inserted here, though SQLModifyOrderDetail and the status updates below
		''' set it.
		''' </summary>
		Public Shared ReadOnly Property SQLCreateOrderDetail() As String
			Get
				Dim strSQL As String
				' @orderId links the line to an OrderMaster row, and @drugId links it to a
				' DrugMaster row.
				strSQL = "INSERT INTO OrderDetail " & _
						"(OrderId, DrugId, Quantity " & _
						") VALUES " & _
						"(@orderId, @drugId, @quantity" & _
						")"
				Return strSQL
			End Get
		End Property

        Public Shared ReadOnly Property SQLCreateBottleMaster() As String
            Get
                Dim strSQL As String
                ' The placeholder names differ from the column names. @qtyPerBottle fills
                ' QuantityinBottle and @quantity fills TotalQuantity, so a caller binding by
                ' column name would miss both. DetailId links each bottle row to an OrderDetail
                ' line.
                strSQL = "INSERT INTO BottleMaster " & _
                        "(DetailId, QuantityinBottle, TotalQuantity " & _
                        ") VALUES " & _
                        "(@detailId, @qtyPerBottle, @quantity" & _
                        ")"
                Return strSQL
            End Get
        End Property

        Public Shared ReadOnly Property SQLModifyPatient() As String
            Get
                Dim strSQL As String
                ' Each fragment ends in a space. Without the space after PatientMaster, the joined
                ' text would read PatientMasterSET and fail to parse.
                strSQL = "UPDATE PatientMaster " & _
                        "SET Name = @patName, " & _
                            "InsuranceProvider = @patInsuranceProvider, " & _
                            "PhysicianName = @patPhysicianName " & _
                        "WHERE PatientId = @patId"
                Return strSQL
            End Get
        End Property

        Public Shared ReadOnly Property SQLModifyDrug() As String
            Get
                Dim strSQL As String
                ' Every placeholder of SQLCreateDrug is reused with the same name, plus @drugId
                ' for the WHERE clause. One parameter set serves both statements once @drugId is
                ' added.
                strSQL = "UPDATE DrugMaster " & _
                        "SET DrugName = @drugName, " & _
                                "ChemicalName = @drugChemicalName, " & _
                                "Manufacturer = @drugManufacturer, " & _
                                "GTIN = @drugGtin, " & _
                                "NDC = @drugNdc, " & _
                                "LotNo = @drugLotNo, " & _
                                "ExpDate = @drugExpDate, " & _
                                "DosageForm = @drugDosageForm, " & _
                                "IntakeInstr = @drugIntakeInstr, " & _
                                "DrugStrength = @drugDrugStrength, " & _
                                "MaxQtyPerBottle = @maxQtyPerBottle, " & _
                                "Dispenser = @drugDispenser " & _
                        "WHERE DrugId = @drugId"
                Return strSQL
            End Get
        End Property

        Public Shared ReadOnly Property SQLModifyOrderMaster() As String
            Get
                Dim strSQL As String
                ' This reassigns the order to another patient. OrderDate and the order's detail
                ' lines are left as they are.
                strSQL = "UPDATE OrderMaster " & _
                        "SET PatientId = @patId " & _
                        "WHERE OrderId = @orderId"
                Return strSQL
            End Get
        End Property

        Public Shared ReadOnly Property SQLModifyOrderDetail() As String
            Get
                Dim strSQL As String
                ' OrderId is not in the SET list, so a line cannot move to another order. Status
                ' must always be bound here, even when only the drug or quantity changes.
                strSQL = "UPDATE OrderDetail " & _
                        "SET DrugId = @drugId, " & _
                            "Quantity = @quantity, " & _
                            "Status = @status " & _
                        "WHERE DetailId = @detailId"
                Return strSQL
            End Get
        End Property

        ''' <summary>
        ''' Changes only Status, so it suits callers that do not hold the line's drug and quantity.
        ''' </summary>
        Public Shared ReadOnly Property SQLModifyOrderDetailStatus() As String
            Get
                Dim strSQL As String
                ' Only the one line with this DetailId is changed. Compare
                ' SQLModifyAllOrderDetailStatus, which needs only @status.
                strSQL = "UPDATE OrderDetail " & _
                        "SET Status = @status " & _
                        "WHERE DetailId = @detailId"
                Return strSQL
            End Get
        End Property

        ''' <summary>
        ''' There is no WHERE clause, so this sets Status on every row of OrderDetail in one
        ''' statement.
        ''' </summary>
        Public Shared ReadOnly Property SQLModifyAllOrderDetailStatus() As String
            Get
                Dim strSQL As String
                ' Because @status is the only parameter, a caller cannot limit this to one order.
                ' It is bound once and applied to all rows.
                strSQL = "UPDATE OrderDetail " & _
                        "SET Status = @status"
                Return strSQL
            End Get
        End Property

        Public Shared ReadOnly Property SQLDeletePatient() As String
            Get
                Dim strSQL As String
                ' Only the PatientMaster row goes. OrderMaster rows carrying this PatientId are
                ' not removed by this text.
                strSQL = "DELETE FROM PatientMaster " & _
                        "WHERE PatientId = @patId"
                Return strSQL
            End Get
        End Property

        Public Shared ReadOnly Property SQLDeleteDrug() As String
            Get
                Dim strSQL As String
                ' OrderDetail rows that use this DrugId are not touched by this statement.
                strSQL = "DELETE FROM DrugMaster " & _
                        "WHERE DrugId = @drugId"
                Return strSQL
            End Get
        End Property

        Public Shared ReadOnly Property SQLDeleteOrderMaster() As String
            Get
                Dim strSQL As String
                ' The order's detail lines stay unless SQLDeleteOrderDetailByOrderId is also run
                ' with the same @orderId.
                strSQL = "DELETE FROM OrderMaster " & _
                        "WHERE OrderId = @orderId"
                Return strSQL
            End Get
        End Property

        Public Shared ReadOnly Property SQLDeleteOrderDetailByDetailId() As String
            Get
                Dim strSQL As String
                ' BottleMaster rows keyed by this DetailId are not removed here. No text in this
                ' class deletes from BottleMaster.
                strSQL = "DELETE FROM OrderDetail " & _
                        "WHERE DetailId = @detailId"
                Return strSQL
            End Get
        End Property

        ''' <summary>
        ''' Removes every detail line of the given order at once, unlike
        ''' SQLDeleteOrderDetailByDetailId, which removes a single line.
        ''' </summary>
        Public Shared ReadOnly Property SQLDeleteOrderDetailByOrderId() As String
            Get
                Dim strSQL As String
                ' An order with no lines deletes zero rows, which is not an error.
                strSQL = "DELETE FROM OrderDetail " & _
                        "WHERE OrderId = @orderId"
                Return strSQL
            End Get
        End Property

        ''' <summary>
        ''' No filter and no ORDER BY, so every patient is returned in whatever order the server
        ''' chooses.
        ''' </summary>
        Public Shared ReadOnly Property SQLGetAllPatient() As String
            Get
                Dim strSQL As String
                ' Readers that use column ordinals depend on this order, with PatientId at 0 and
                ' PhysicianName at 3.
                strSQL = "SELECT PatientId, Name, InsuranceProvider, PhysicianName " & _
                        "FROM PatientMaster"
                Return strSQL
            End Get
        End Property

        Public Shared ReadOnly Property SQLGetAllDrug() As String
            Get
                Dim strSQL As String
                ' The columns follow SQLCreateDrug's order with DrugId placed first. Reading by
                ' ordinal therefore shifts each insert position by one, so DrugName is at 1 and
                ' Dispenser at 12.
                strSQL = "SELECT DrugId, DrugName, ChemicalName, Manufacturer, GTIN, " & _
                        "NDC, LotNo, ExpDate, DosageForm, IntakeInstr, " & _
                        "DrugStrength, MaxQtyPerBottle, Dispenser " & _
                        "FROM DrugMaster"
                Return strSQL
            End Get
        End Property

        ''' <summary>
        ''' OrderDate is read here but set by none of the INSERT or UPDATE texts in this class.
        ''' </summary>
        Public Shared ReadOnly Property SQLGetAllOrderMaster() As String
            Get
                Dim strSQL As String
                ' OrderId here is the value the database assigned during SQLCreateOrderMaster.
                strSQL = "SELECT OrderId, PatientId, OrderDate " & _
                        "FROM OrderMaster"
                Return strSQL
            End Get
        End Property

        Public Shared ReadOnly Property SQLGetAllOrderDetail() As String
            Get
                Dim strSQL As String
                ' This returns the lines of every order together. Grouping by OrderId is left to
                ' the caller, since there is no WHERE clause on @orderId.
                strSQL = "SELECT DetailId, OrderId, DrugId, Quantity, Status " & _
                        "FROM OrderDetail"
                ' No SELECT for BottleMaster exists among these properties, so bottle rows written
                ' by SQLCreateBottleMaster are not read back through this class.
                Return strSQL
            End Get
        End Property

#End Region

    End Class

End Namespace
