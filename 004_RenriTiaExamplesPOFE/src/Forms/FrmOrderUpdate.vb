' Lets a user enter, edit and delete medication orders held in an in-memory data set of order,
' order-detail, patient, drug and bottle tables loaded through OrderDA. Picking an order in the
' list view switches the form from insert to update mode, fills the fields from the tables and
' keeps the order's detail keys in labels. Submit/Update then copies the fields into the val*
' fields through GetFormValues and routes to Create or Modify, which change the tables and pass
' the whole data set back to OrderDA. The isInsert flag and the visibility of lblOrderId together
' mark which mode the form is in, and Initializer returns the form to insert mode after each
' successful save. An exception during Submit or Update rolls back every pending change in the
' data set.
Imports RenriTia.Examples.POFE.POFEEntity
Imports RenriTia.Examples.POFE.DataAccess
Imports RenriTia.Examples.POFE.POFECommon

Namespace Forms
Public Class FrmOrderUpdate
    Inherits System.Windows.Forms.Form

#Region " Variables "
    ''' <summary>
    ''' Holds the tables read by OrderDA.GetAll; every lookup and edit on this form goes through it,
    ''' and it is replaced wholesale on load and on reload in Activated.
    ''' </summary>
    Public ds As OrderDataSet
    ''' <summary>
    ''' The OrderMaster row of the selected order, found in SetFormValues; Delete removes it, so
    ''' Delete depends on an order having been picked first.
    ''' </summary>
    Private curRow As DataRow
    ''' <summary>
    ''' Next key for BottleMaster rows; it counts down from 0 so new bottle keys are -1, -2 and so
    ''' on, and it is reset to 0 whenever the data set is reloaded.
    ''' </summary>
    Private lastBottleId As Long
    ''' <summary>
    ''' True in insert mode, where Submit creates a new order; false once an order is picked from
    ''' the list, where Update changes it.
    ''' </summary>
    Private isInsert As Boolean
    ''' <summary>
    ''' Stays 0 for a new order because lblOrderId is hidden in insert mode; otherwise it is the
    ''' selected order's id.
    ''' </summary>
    Dim valOrderId As Long

    ''' <summary>
    ''' Snapshot of the form fields taken by GetFormValues just before Create or Modify runs; the
    ''' three-element arrays below match the three drug rows on the form, indexes 0 to 2.
    ''' </summary>
    Dim valPatientName As String
    Dim valPhysicianName As String
    Dim valInsurance As String
    Dim valPatientId As Long
    Dim valNumberOfDrugs As Integer
    ''' <summary>
    ''' Number of detail lines the selected order had when loaded, set in SetFormValues; Modify
    ''' compares it with the new count to decide which lines to update, delete or add.
    ''' </summary>
    Dim valOldNumberOfDrugs As Integer
    Dim valDrugName(2) As String
    Dim valQuantity(2) As Single
    ''' <summary>
    ''' Shared across every instance of the form; when set, the next activation reloads everything,
    ''' and the flag is cleared afterwards.
    ''' </summary>
    Private Shared blnLoad As Boolean = False


#End Region



#Region " Form Event Handlers "

    ''' <summary>
    ''' Cleared so the first activation after loading doesn't repeat the load work below.
    ''' </summary>
    Private Sub FrmOrderUpdate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        blnLoad = False
        Initializer()
        Dim od As New OrderDA
        ' The list and the drug combos are built from this data set, so it must be loaded before
        ' the next two calls.
        ds = od.GetAll()
        BuildListView()
        InitializeDrugCombo()
        lastBottleId = 0
    End Sub

    ''' <summary>
    ''' Refills the three drug combos with every DrugMaster name in table order, so the same index
    ''' names the same drug in each combo; with no drug rows the array is empty and the combos stay
    ''' empty.
    ''' </summary>
    Private Sub InitializeDrugCombo()
        Dim j As Integer
        Dim i As Integer
        cboDrugName1.Items.Clear()
        cboDrugName2.Items.Clear()
        cboDrugName3.Items.Clear()
        Dim drugs() As String
        Dim noOfRows As Integer

        j = 0
        noOfRows = ds.Tables("DrugMaster").Rows.Count
        ReDim drugs(noOfRows - 1)
        For Each dr As DataRow In ds.Tables("DrugMaster").Rows
            drugs(j) = dr("DrugName").ToString
            j = j + 1
        Next

        For i = 0 To noOfRows - 1
            With cboDrugName1
                .Items.Add(drugs(i))
            End With
            With cboDrugName2
                .Items.Add(drugs(i))
            End With
            With cboDrugName3
                .Items.Add(drugs(i))
            End With
        Next
    End Sub

    ''' <summary>
    ''' Puts the form back into insert mode: empties the entry fields, hides the order id and the
    ''' drug group and disables Delete; the drug combos are left as they are.
    ''' </summary>
    Private Sub Initializer()
        isInsert = True
        ''Initialize Common Controls
        Common.FillInsuranceProviderCombo(cboInsurance, True)
        txtPatientName.Text = String.Empty
        txtPhysicianName.Text = String.Empty
        txtPatientId.Text = String.Empty
        txtNoOfDrugs.Text = String.Empty

        txtQty1.Text = String.Empty
        txtQty2.Text = String.Empty
        txtQty3.Text = String.Empty

        lblId.Visible = False
        lblOrderId.Visible = False
        gbxDrugList.Visible = False
        SetModifyButton()
        cmdDelete.Enabled = False
        ' the other combo values can change dynamically
    End Sub
    ''' <summary>
    ''' Lists one item per order id; rows marked Deleted are skipped because they stay in the table
    ''' until the changes are accepted, and reading their fields would throw.
    ''' </summary>
    Private Sub BuildListView()
        If ds.Tables("OrderMaster").Rows.Count > 0 Then
            With lvwOrderDetail
                Dim lvi As ListViewItem
                ' BeginUpdate and EndUpdate suspend repainting while the columns and items are
                ' rebuilt.
                .BeginUpdate()
                .LabelEdit = False
                .FullRowSelect = True
                .GridLines = True
                .View = View.Details
                .AllowColumnReorder = True
                .Items.Clear()
                .Columns.Clear()
                .Columns.Add("Order Id", 150, HorizontalAlignment.Left)   ' col 1
                For Each dr As DataRow In ds.Tables("OrderMaster").Rows
                    If dr.RowState <> DataRowState.Deleted Then
                        lvi = New ListViewItem(Convert.ToString(dr("OrderId"))) ' build item for col 1
                        .Items.Add(lvi)
                    End If
                Next dr
                .EndUpdate()
            End With
        End If
    End Sub

    ''' <summary>
    ''' The caption and the read-only patient id both follow isInsert; in update mode the patient id
    ''' is fixed because Modify and Delete look up the patient row by it. The ampersand makes the
    ''' following letter the button's access key.
    ''' </summary>
    Private Sub SetModifyButton()
        cmdModify.Text = IIf(isInsert, "&Submit", "&Update")
        txtPatientId.ReadOnly = IIf(isInsert, False, True)
    End Sub

    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        ' Hides rather than closes, so this instance and its data set stay alive for the next time
        ' it is shown.
        Me.Hide()
    End Sub
    Private Sub txtNoOfDrugs_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoOfDrugs.Validated
        ' Clears any error icon left by a failed validation once the value passes.
        ErrProvider1.SetError(txtNoOfDrugs, "")
    End Sub

    Private Sub txtNoOfDrugs_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtNoOfDrugs.Validating
        ' Moving focus to Exit or Clear skips the check so the user can leave or reset a form
        ' holding a bad value.
        If Me.ActiveControl Is Nothing OrElse ((Me.ActiveControl.Name = Me.cmdExit.Name) Or (Me.ActiveControl.Name = Me.cmdClear.Name)) Then
            Return
        End If
        Dim msg As String = "Invalid Number of Drugs"
        Try
            ' An empty box passes; a non-numeric value makes Convert.ToInt64 throw and is caught
            ' below, and only 1 to 3 drugs are accepted because the form has three drug rows.
            If txtNoOfDrugs.Text.Trim <> String.Empty Then
                If (Convert.ToInt64(txtNoOfDrugs.Text.Trim) <= 0) Or (Convert.ToInt64(txtNoOfDrugs.Text.Trim) > 3) Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
        Finally
            ' Runs for both the range failure and the conversion failure: hides the drug rows,
            ' selects the text for retyping and shows the message.
            If (e.Cancel) Then
                Me.gbxDrugList.Visible = False
                txtNoOfDrugs.Select(0, txtNoOfDrugs.Text.Length)
                ErrProvider1.SetError(txtNoOfDrugs, msg)
            End If
        End Try
    End Sub

    Private Sub cboInsurance_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboInsurance.Enter
        ' Drops the prompt entry when the user enters the combo so it can't be picked as a
        ' provider.
        Common.RemoveComboItem(cboInsurance, "Select Insurance Provider")
    End Sub

    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        ' Resets to insert mode and refills the drug combos, discarding whatever was typed.
        Initializer()
        InitializeDrugCombo()
    End Sub

    ''' <summary>
    ''' Copies every entry field into the val* fields; a non-numeric patient id, drug count or
    ''' quantity throws, which cmdModify_Click catches before any table is touched.
    ''' </summary>
    Private Sub GetFormValues()
        Try
            ' lblOrderId is shown only while an existing order is selected, so its visibility
            ' decides whether there is an order id to read.
            If Me.lblOrderId.Visible Then
                valOrderId = Convert.ToInt64(Me.lblOrderId.Text.Trim)
            Else
                valOrderId = 0
            End If
            valPatientName = txtPatientName.Text.Trim
            valPatientId = CType(txtPatientId.Text.Trim, Long)
            valPhysicianName = txtPhysicianName.Text.Trim
            valInsurance = cboInsurance.Text

            valNumberOfDrugs = CType(txtNoOfDrugs.Text.Trim, Integer)

            valDrugName(0) = cboDrugName1.Text
            valDrugName(1) = cboDrugName2.Text
            valDrugName(2) = cboDrugName3.Text

            ' An empty quantity box becomes 0; IIf evaluates both branches, and non-empty text is
            ' converted to Single on assignment, e.g. "12" gives 12.
            valQuantity(0) = IIf(txtQty1.Text.Trim = String.Empty, 0, txtQty1.Text.Trim)
            valQuantity(1) = IIf(txtQty2.Text.Trim = String.Empty, 0, txtQty2.Text.Trim)
            valQuantity(2) = IIf(txtQty3.Text.Trim = String.Empty, 0, txtQty3.Text.Trim)
        Catch ex As Exception
            ' Only the message is kept in the rethrown exception.
            Throw New Exception(ex.Message)
        End Try
     End Sub

    ''' <summary>
    ''' Adds a patient row, an order row and one detail row per drug from the val* fields, then
    ''' sends the data set to OrderDA.Create. PatientMaster is searched elsewhere with Rows.Find by
    ''' patient id, so it is keyed on it, and reusing an existing patient id makes Rows.Add throw,
    ''' which cmdModify_Click turns into a rollback.
    ''' </summary>
    Private Sub Create()
        Dim dr As DataRow
        dr = ds.Tables("PatientMaster").NewRow()
        dr("PatientId") = valPatientId
        dr("Name") = valPatientName
        dr("PhysicianName") = valPhysicianName
        dr("InsuranceProvider") = valInsurance
        ds.Tables("PatientMaster").Rows.Add(dr)

        dr = ds.Tables("OrderMaster").NewRow()    ' create a order row
        dr("OrderId") = valOrderId
        dr("PatientId") = valPatientId
        ds.Tables("OrderMaster").Rows.Add(dr)
        '' put order detail
        Dim i As Integer
        ' A count of 1, 2 or 3 adds that many detail rows from drug slots 0 to n-1; any other
        ' count adds none.
        Select Case valNumberOfDrugs

            Case 1
                dr = ds.Tables("OrderDetail").NewRow()
                ' Temporary negative keys, one per line (-1, -2, -3), keep the new detail rows
                ' distinct within the table.
                dr("DetailId") = -1
                ' the next two items (orderid & patient id) should not
                ' be set. it is automatically set by dataset 
                dr("DrugId") = GetDrugId(valDrugName(0))
                dr("Quantity") = valQuantity(0)
                ds.Tables("OrderDetail").Rows.Add(dr)
            Case 2
                dr = ds.Tables("OrderDetail").NewRow()
                dr("DetailId") = -1
                ' the next two items (orderid & patient id) should not
                ' be set. it is automatically set by dataset 
                dr("DrugId") = GetDrugId(valDrugName(0))
                dr("Quantity") = valQuantity(0)
                ds.Tables("OrderDetail").Rows.Add(dr)

                dr = ds.Tables("OrderDetail").NewRow()
                dr("DetailId") = -2
                ' the next two items (orderid & patient id) should not
                ' be set. it is automatically set by dataset 
                dr("DrugId") = GetDrugId(valDrugName(1))
                dr("Quantity") = valQuantity(1)
                ds.Tables("OrderDetail").Rows.Add(dr)

            Case 3
                dr = ds.Tables("OrderDetail").NewRow()
                dr("DetailId") = -1
                ' the next two items (orderid & patient id) should not
                ' be set. it is automatically set by dataset 
                dr("DrugId") = GetDrugId(valDrugName(0))
                dr("Quantity") = valQuantity(0)
                ds.Tables("OrderDetail").Rows.Add(dr)

                dr = ds.Tables("OrderDetail").NewRow()
                dr("DetailId") = -2
                ' the next two items (orderid & patient id) should not
                ' be set. it is automatically set by dataset 
                dr("DrugId") = GetDrugId(valDrugName(1))
                dr("Quantity") = valQuantity(1)
                ds.Tables("OrderDetail").Rows.Add(dr)


                dr = ds.Tables("OrderDetail").NewRow()
                dr("DetailId") = -3
                ' the next two items (orderid & patient id) should not
                ' be set. it is automatically set by dataset 
                dr("DrugId") = GetDrugId(valDrugName(2))
                dr("Quantity") = valQuantity(2)
                ds.Tables("OrderDetail").Rows.Add(dr)
        End Select

        '' if super sub class of dataset have been used then we wouldn't
        '' have to use the class string.

        Dim od As New OrderDA()
        ' OrderDA.Create receives the whole data set, not just the new rows; on success the form
        ' returns to insert mode.
        If od.Create(ds) Then
            MsgBox("New Order Created")
            Initializer()
        Else
            MsgBox("Order Entry Failed")
        End If
    End Sub

    ''' <summary>
    ''' Updates the selected order in place: patient fields are overwritten on the row found by the
    ''' read-only patient id, then the detail lines are reconciled against the count loaded by
    ''' SetFormValues before OrderDA.Modify is called.
    ''' </summary>
    Private Sub Modify()
        Dim dr As DataRow

        dr = ds.Tables("PatientMaster").Rows.Find(Convert.ToInt64(txtPatientId.Text))
        dr("Name") = valPatientName
        dr("PhysicianName") = valPhysicianName
        dr("InsuranceProvider") = valInsurance

        ' Each of the three lines is updated where the order had it and keeps it, deleted where
        ' it no longer has it, and added where it is new, whatever the old and new counts.
        Dim detailIds() As Label = {Me.lblOrderDetId1, Me.lblOrderDetId2, Me.lblOrderDetId3}
        For i As Integer = 0 To 2
            If i < valOldNumberOfDrugs Then
                ' The labels hold the DetailIds that SetFormValues loaded, so slot i maps back to
                ' the same detail row.
                dr = ds.Tables("OrderDetail").Rows.Find(Convert.ToInt64(detailIds(i).Text))
                If i < valNumberOfDrugs Then
                    dr("DrugId") = GetDrugId(valDrugName(i))
                    dr("Quantity") = valQuantity(i)
                Else
                    dr.Delete()
                End If
            ElseIf i < valNumberOfDrugs Then
                dr = ds.Tables("OrderDetail").NewRow()
                dr("DetailId") = -(i + 1)
                ' The new line belongs to an order that already exists, so its OrderId is taken
                ' from the label here.
                dr("OrderId") = Convert.ToInt64(Me.lblOrderId.Text)
                dr("DrugId") = GetDrugId(valDrugName(i))
                dr("Quantity") = valQuantity(i)
                ds.Tables("OrderDetail").Rows.Add(dr)
            End If
        Next
        Dim od As New OrderDA()
        If od.Modify(ds) Then
            MsgBox("Order Modifed")
            Initializer()
        Else
            MsgBox("Order Modify Failed")
        End If
    End Sub

    ''' <summary>
    ''' Marks the selected order's detail rows, its OrderMaster row (curRow) and its patient row as
    ''' deleted, then passes the data set to OrderDA.Delete; it relies on SetFormValues having set
    ''' curRow and the patient id.
    ''' </summary>
    Private Sub Delete()
        Dim pr As DataRow
        For Each dr As DataRow In ds.Tables("OrderDetail").Rows
            If Convert.ToInt64(dr("OrderId")) = Convert.ToInt64(Me.lblOrderId.Text) Then
                dr.Delete()
            End If
        Next
        Me.curRow.Delete()   ' delete the order master table row
        ' The patient is looked up by the read-only id box filled from the order row, so the
        ' patient tied to this order is the one removed.
        pr = ds.Tables("PatientMaster").Rows.Find(Convert.ToInt64(txtPatientId.Text))
        pr.Delete()
        '' create a order dataadapter
        Dim od As New OrderDA()
        If od.Delete(ds) Then
            MsgBox("Order Deleted")
            Initializer()
        Else
            MsgBox("Order Delete Failed")
        End If
    End Sub

    Private Sub cboDrugName1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDrugName1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Searches DrugMaster row by row for an exact name match and returns the first match's DrugId,
    ''' or 0 when none matches, for example for an empty combo.
    ''' </summary>
    Private Function GetDrugId(ByVal drugNm As String) As Long
        For Each dr As DataRow In Me.ds.Tables("DrugMaster").Rows
            If dr("DrugName").ToString() = drugNm Then
                Return Convert.ToInt64(dr("DrugId"))
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Reads the fields, then creates or updates depending on isInsert; only creation rebuilds the
    ''' list, because an update leaves the order ids unchanged.
    ''' </summary>
    Private Sub cmdModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModify.Click
        Try
            GetFormValues()
            If isInsert Then
                Create()
                BuildListView()
            Else
                Modify()
            End If
        Catch ex As Exception
            MsgBox("Operation Failed" & vbCrLf & ex.Message)
            ' Undoes every uncommitted change in the whole data set, including rows that Create or
            ' Modify added before the failure.
            Me.ds.RejectChanges()
        End Try
    End Sub

    Private Sub txtNoOfDrugs_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoOfDrugs.TextChanged
        ' on each textchange check if valid value exists if so validate
        ' then the other fields are enabled.
        Dim noOfSelections As Integer
        Try
            ' Empty, non-numeric or out-of-range text hides the drug group; a value n from 1 to 3
            ' shows the first n drug rows and hides the rest, e.g. 2 shows rows 1 and 2 only.
            If txtNoOfDrugs.Text.Trim <> String.Empty Then
                'Get the no. of drugs to be ordered 
                If (Convert.ToInt64(txtNoOfDrugs.Text.Trim) <= 0) Or (Convert.ToInt64(txtNoOfDrugs.Text.Trim) > 3) Then
                    Me.gbxDrugList.Visible = False
                    Return
                End If
            Else
                Me.gbxDrugList.Visible = False
                Return
            End If
            noOfSelections = Convert.ToInt32(txtNoOfDrugs.Text.Trim)
            Me.gbxDrugList.Visible = True
            Select Case noOfSelections
                Case 1
                    cboDrugName1.Visible = True
                    txtQty1.Visible = True
                    cboDrugName2.Visible = False
                    txtQty2.Visible = False
                    cboDrugName3.Visible = False
                    txtQty3.Visible = False
                Case 2
                    cboDrugName1.Visible = True
                    txtQty1.Visible = True
                    cboDrugName2.Visible = True
                    txtQty2.Visible = True
                    cboDrugName3.Visible = False
                    txtQty3.Visible = False
                Case 3
                    cboDrugName1.Visible = True
                    txtQty1.Visible = True
                    cboDrugName2.Visible = True
                    txtQty2.Visible = True
                    cboDrugName3.Visible = True
                    txtQty3.Visible = True
            End Select
        Catch ex As Exception
            Me.gbxDrugList.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Picking an order switches the form to update mode and loads it; a selection change that
    ''' leaves nothing selected keeps the current mode and fields.
    ''' </summary>
    Private Sub lvwOrderDetail_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwOrderDetail.SelectedIndexChanged
        With lvwOrderDetail
            If .SelectedItems.Count > 0 Then
                isInsert = False
                SetModifyButton()
                cmdDelete.Enabled = True
                lblOrderId.Visible = True
                ' SetFormValues reads the order id back from this label, so it must be set before
                ' that call.
                lblOrderId.Text = .SelectedItems.Item(0).Text  ' get Order Id
                lblId.Visible = True
                SetFormValues()
            End If

        End With
    End Sub
    ''' <summary>
    ''' Fills the form from the selected order: patient fields from PatientMaster, then each detail
    ''' line's quantity and drug name, with the DetailIds kept in labels for Modify.
    ''' </summary>
    Public Sub SetFormValues()
        Dim odtls() As Long
        ' Refilled first so the drug names set into the combos below come from the current
        ' DrugMaster rows.
        InitializeDrugCombo()
        ' With no order selected only the drug lists are refreshed.
        If Not lblOrderId.Visible Then Return
        curRow = ds.Tables("OrderMaster").Rows.Find(Convert.ToInt64(lblOrderId.Text))
        ' Assigning the number to Text converts it to its string form; this id is then used for
        ' the patient lookup.
        txtPatientId.Text = Convert.ToInt64(curRow("PatientId"))
        ' Get Patient Details from Patient Master
        Dim dr As DataRow = ds.Tables("PatientMaster").Rows.Find(Convert.ToInt64(txtPatientId.Text))
        txtPatientName.Text = Convert.ToString(dr("Name"))
        txtPhysicianName.Text = Convert.ToString(dr("PhysicianName"))
        cboInsurance.Text = Convert.ToString(dr("InsuranceProvider"))
        ' Get No of Drugs and Drug Detail Ids of the Order
        Dim j As Integer = 0
        ' Collects the order's DetailIds in table order, growing the array by one per match; j
        ' ends as the line count, e.g. 2 for an order with two detail rows.
        For Each dr1 As DataRow In ds.Tables("OrderDetail").Rows
            If Convert.ToInt64(dr1("OrderId")) = Convert.ToInt64(lblOrderId.Text) Then
                ReDim Preserve odtls(j)
                odtls(j) = Convert.ToInt64(dr1("DetailId"))
                j += 1
            End If
        Next
        ' Setting the count raises TextChanged, which shows exactly j drug rows; the same count is
        ' kept as the old count for Modify.
        Me.txtNoOfDrugs.Text = j
        Me.valOldNumberOfDrugs = j
        ' Show data in tables
        Dim dr2, dr3, dr4 As DataRow
        ' Counts of 1 to 3 fill that many slots and blank the unused combo text and detail labels;
        ' any other count fills nothing.
        Select Case j
            Case 1
                Me.lblOrderDetId1.Text = odtls(0)
                dr2 = ds.Tables("OrderDetail").Rows.Find(odtls(0))
                Me.txtQty1.Text = dr2("Quantity").ToString()
                ' Each line's drug name comes from DrugMaster through the DrugId stored on the
                ' detail row.
                dr3 = ds.Tables("DrugMaster").Rows.Find(dr2("DrugId"))
                Me.cboDrugName1.Text = dr3("DrugName").ToString
                
                Me.cboDrugName2.Text = ""

                Me.cboDrugName3.Text = ""

                Me.lblOrderDetId2.Text = ""

                Me.lblOrderDetId3.Text = ""

            Case 2
                Me.lblOrderDetId1.Text = odtls(0)
                dr2 = ds.Tables("OrderDetail").Rows.Find(odtls(0))
                Me.txtQty1.Text = dr2("Quantity").ToString()
                dr3 = ds.Tables("DrugMaster").Rows.Find(dr2("DrugId"))
                Me.cboDrugName1.Text = dr3("DrugName").ToString

                Me.lblOrderDetId2.Text = odtls(1)
                dr2 = ds.Tables("OrderDetail").Rows.Find(odtls(1))
                Me.txtQty2.Text = dr2("Quantity").ToString()
                dr3 = ds.Tables("DrugMaster").Rows.Find(dr2("DrugId"))
                Me.cboDrugName2.Text = dr3("DrugName").ToString

                Me.cboDrugName3.Text = ""

                Me.lblOrderDetId3.Text = ""

            Case 3
                Me.lblOrderDetId1.Text = odtls(0)
                dr2 = ds.Tables("OrderDetail").Rows.Find(odtls(0))
                Me.txtQty1.Text = dr2("Quantity").ToString()
                dr3 = ds.Tables("DrugMaster").Rows.Find(dr2("DrugId"))
                Me.cboDrugName1.Text = dr3("DrugName").ToString

                Me.lblOrderDetId2.Text = odtls(1)
                dr2 = ds.Tables("OrderDetail").Rows.Find(odtls(1))
                Me.txtQty2.Text = dr2("Quantity").ToString()
                dr3 = ds.Tables("DrugMaster").Rows.Find(dr2("DrugId"))
                Me.cboDrugName2.Text = dr3("DrugName").ToString

                Me.lblOrderDetId3.Text = odtls(2)
                dr2 = ds.Tables("OrderDetail").Rows.Find(odtls(2))
                Me.txtQty3.Text = dr2("Quantity").ToString()
                dr3 = ds.Tables("DrugMaster").Rows.Find(dr2("DrugId"))
                Me.cboDrugName3.Text = dr3("DrugName").ToString
        End Select
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ' Deletion goes ahead only when the user confirms with OK.
        If MsgBox("Do you really want to delete", MsgBoxStyle.OKCancel, "CMPO") = MsgBoxResult.Ok Then
            Try
                Delete()
                ' Rebuilds the list so the deleted order no longer shows.
                BuildListView()
            Catch ex As Exception
                MsgBox("Operation Failed" & vbCrLf & ex.Message)
            End Try
        End If
    End Sub

    Private Sub txtPatientId_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPatientId.Validating
        ' As with the drug count, focus moving to Exit or Clear skips the check.
        If Me.ActiveControl Is Nothing OrElse ((Me.ActiveControl.Name = Me.cmdExit.Name) Or Me.ActiveControl.Name = Me.cmdClear.Name) Then
            Return
        End If
        Dim msg As String = "Invalid Patient Id"
        Try
            ' Empty passes; negative or non-numeric ids are rejected, while 0 is accepted.
            If txtPatientId.Text.Trim <> String.Empty Then
                If Convert.ToInt64(txtPatientId.Text.Trim) < 0 Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
        Finally
            If (e.Cancel) Then
                txtPatientId.Select(0, txtPatientId.Text.Length)
                ErrProvider1.SetError(txtPatientId, msg)
            End If
        End Try
    End Sub

    Private Sub txtPatientId_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPatientId.Validated
        ErrProvider1.SetError(txtPatientId, "")
    End Sub


    ''' <summary>
    ''' Same rules for each of the three quantity boxes: empty passes, while negatives and text that
    ''' isn't a whole number are rejected, so a decimal such as 2.5 is refused.
    ''' </summary>
    Private Sub txtQty1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtQty1.Validating
        If Me.ActiveControl Is Nothing OrElse ((Me.ActiveControl.Name = Me.cmdExit.Name) Or Me.ActiveControl.Name = Me.cmdClear.Name) Then
            Return
        End If
        Dim msg As String = "Invalid Quantity"
        Try
            If txtQty1.Text.Trim <> String.Empty Then
                If Convert.ToInt64(txtQty1.Text.Trim) < 0 Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
        Finally
            If (e.Cancel) Then
                txtQty1.Select(0, txtQty1.Text.Length)
                ErrProvider1.SetError(txtQty1, msg)
            End If
        End Try
    End Sub

    Private Sub txtQty1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQty1.Validated
        ErrProvider1.SetError(txtQty1, "")
    End Sub


    Private Sub txtQty2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtQty2.Validating
        If Me.ActiveControl Is Nothing OrElse ((Me.ActiveControl.Name = Me.cmdExit.Name) Or Me.ActiveControl.Name = Me.cmdClear.Name) Then
            Return
        End If
        Dim msg As String = "Invalid Quantity"
        Try
            If txtQty2.Text.Trim <> String.Empty Then
                If Convert.ToInt64(txtQty2.Text.Trim) < 0 Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
        Finally
            If (e.Cancel) Then
                txtQty2.Select(0, txtQty2.Text.Length)
                ErrProvider1.SetError(txtQty2, msg)
            End If
        End Try
    End Sub

    Private Sub txtQty2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQty2.Validated
        ErrProvider1.SetError(txtQty2, "")
    End Sub


    Private Sub txtQty3_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtQty3.Validating
        If Me.ActiveControl Is Nothing OrElse ((Me.ActiveControl.Name = Me.cmdExit.Name) Or Me.ActiveControl.Name = Me.cmdClear.Name) Then
            Return
        End If
        Dim msg As String = "Invalid Quantity"
        Try
            If txtQty3.Text.Trim <> String.Empty Then
                If Convert.ToInt64(txtQty3.Text.Trim) < 0 Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
        Finally
            If (e.Cancel) Then
                txtQty3.Select(0, txtQty3.Text.Length)
                ErrProvider1.SetError(txtQty3, msg)
            End If
        End Try
    End Sub

    Private Sub txtQty3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQty3.Validated
        ErrProvider1.SetError(txtQty3, "")
    End Sub

#End Region

#Region " Create Bottle Records "

    ''' <summary>
    ''' Splits a detail line's total quantity into BottleMaster rows, each holding at most the
    ''' drug's MaxQtyPerBottle, with any remainder in the last bottle. For example, total 250 with a
    ''' maximum of 100 gives remainder 50 and Fix(2.5) = 2 full bottles, plus one for the remainder:
    ''' 100, 100, 50. A total of 200 gives exactly two bottles of 100, and a total of 0 adds no
    ''' rows.
    ''' </summary>
    Private Sub CreateBottleTableRows(ByVal detailId As Long, ByVal totalQty As Single, ByVal drugId As Long)
        Dim remainder, maxQtyPerBottle As Single
        Dim qtyFromMod As Single = totalQty
        Dim numberOfBottles As Integer = 0
        ' The drug row is found by its primary key, and the bottle size comes from it.
        Dim drug As DataRow = Me.ds.Tables("DrugMaster").Rows.Find(drugId)
        maxQtyPerBottle = drug("MaxQtyPerBottle")
        remainder = qtyFromMod Mod maxQtyPerBottle
        ' Fix drops the fractional part, counting only completely filled bottles.
        numberOfBottles = CType(Fix(qtyFromMod / maxQtyPerBottle), Integer)

        Dim i As Integer
        'create n rows with quantity = maxBottleQuantity
        'create the last row with quantity remainder
        'only if remainder
        If remainder <> 0 Then
            numberOfBottles += 1
        End If
        Dim dr As DataRow
        For i = 1 To numberOfBottles
            dr = Me.ds.Tables("BottleMaster").NewRow
            lastBottleId -= 1  '' this makes the bottle key negative so that there
            '' wont be problem wit the primary key
            dr("BottleId") = lastBottleId
            dr("DetailId") = detailId
            ' Every bottle of a line records the line's full total alongside its own quantity.
            dr("TotalQuantity") = totalQty
            ' Only the last bottle can be partial; when the total divides evenly it is full like
            ' the rest.
            If i = numberOfBottles Then
                If remainder <> 0 Then
                    dr("QuantityinBottle") = remainder
                Else
                    dr("QuantityinBottle") = maxQtyPerBottle
                End If
            Else
                dr("QuantityinBottle") = maxQtyPerBottle
            End If
            Me.ds.Tables("BottleMaster").Rows.Add(dr)
        Next
    End Sub

#End Region

    ''' <summary>
    ''' When the shared flag is set, repeats the load sequence: reset to insert mode, reload the
    ''' data set, rebuild the list and the drug combos, and restart bottle keys at 0.
    ''' </summary>
    Private Sub FrmOrderUpdate_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If blnLoad Then
            Initializer()
            Dim od As New OrderDA
            ds = od.GetAll
            BuildListView()

            Dim j As Integer
            Dim i As Integer
            ' Same combo fill as InitializeDrugCombo.
            cboDrugName1.Items.Clear()
            cboDrugName2.Items.Clear()
            cboDrugName3.Items.Clear()
            Dim drugs() As String
            Dim noOfRows As Integer

            j = 0
            noOfRows = ds.Tables("DrugMaster").Rows.Count
            ReDim drugs(noOfRows - 1)
            For Each dr As DataRow In ds.Tables("DrugMaster").Rows
                drugs(j) = dr("DrugName").ToString
                j = j + 1
            Next

            For i = 0 To noOfRows - 1
                With cboDrugName1
                    .Items.Add(drugs(i))
                End With
                With cboDrugName2
                    .Items.Add(drugs(i))
                End With
                With cboDrugName3
                    .Items.Add(drugs(i))
                End With
            Next
            lastBottleId = 0
            ' Cleared so later activations just show the form without reloading.
            blnLoad = False

        End If
    End Sub
End Class
End Namespace
