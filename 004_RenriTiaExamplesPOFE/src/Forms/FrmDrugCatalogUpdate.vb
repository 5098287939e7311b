' Maintains a drug catalog: the form loads every drug into a DrugDataSet through DrugDA, lists
' them, and lets the user create, change or delete one. Choosing a list item copies its row into
' the fields and switches the form from insert mode to update mode, and the Submit/Update button
' then runs either Create or Modify. GetFormValues must run before Create or Modify, since both
' read the val* fields it fills. After each save, the order form's data is reloaded if that form
' exists. The shared blnLoad flag makes the form reload its data when it is shown again after Exit
' hides it.
Imports RenriTia.Examples.POFE.DataAccess
Imports RenriTia.Examples.POFE.POFEEntity
Imports RenriTia.Examples.POFE.POFECommon
Imports RenriTia.Examples.POFE.Forms

Namespace Forms
Public Class FrmDrugCatalogUpdate
    Inherits System.Windows.Forms.Form

    Dim ds As POFEEntity.DrugDataSet
    ''' <summary>
    ''' Row found by SetFormValues for the selected item; Modify and Delete change this row, so both
    ''' rely on a list selection having been made first.
    ''' </summary>
    Dim curRow As DataRow
    ''' <summary>
    ''' True after Initializer and False after a list selection; it picks Create or Modify and the
    ''' caption of cmdModify.
    ''' </summary>
    Dim isInsert As Boolean

    ''' <summary>
    ''' Filled by GetFormValues from the trimmed field contents and then copied into a row by Create
    ''' or Modify.
    ''' </summary>
    Dim valDrugId As Int64
    Dim valDrugName As String
    Dim valChemName As String
    Dim valManufacturer As String
    Dim valGTIN As String
    Dim valNDC As String
    Dim valLotNo As String
    Dim valExpDate As Date
    Dim valDrugDosageForm As String
    Dim valIntakeDir As String
    Dim valDrugStrength As String
    Dim valMaxQty As String
    Dim valDispId As String

    ' This is so that the form is refreshed after it is reopended
    Shared blnLoad As Boolean = False

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Private Sub FrmDrugCatalogUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

       ' Activated also fires after Load on the first show, and with the flag False it does not
       ' load the data a second time.
       blnLoad = False
       Initializer()
       ds = (New DrugDA).GetAll()
       BuildListView()

    End Sub

    Private Sub BuildListView()
        Dim row As System.Data.DataRow
        Dim newItem As ListViewItem

        ' Nothing is rebuilt when the table has no rows.
        If ds.Tables("DrugMaster").Rows.Count > 0 Then
            With lvwTradeItem
                .BeginUpdate()
                .LabelEdit = False
                .FullRowSelect = True
                .GridLines = True
                .View = View.Details
                .AllowColumnReorder = True
                .Items.Clear()
                .Columns.Clear()
                .Columns.Add("Id", 30, HorizontalAlignment.Left)
                .Columns.Add("Name", 150, HorizontalAlignment.Left)

                For Each row In ds.Tables("DrugMaster").Rows
                    ' Rows marked by Delete stay in the table until their changes are accepted,
                    ' and reading their values would throw, so they are skipped.
                    If row.RowState <> DataRowState.Deleted Then
                        ' The first column holds DrugId as text, and a selection copies this text
                        ' into lblDrugId for SetFormValues to look up.
                        newItem = New ListViewItem(Convert.ToString(row.Item("DrugId")))
                        newItem.SubItems.Add(Convert.ToString(row.Item("DrugName")))
                        .Items.Add(newItem)
                    End If
                Next row
                .EndUpdate()
            End With
        End If
        End Sub


    Private Sub Initializer()

        ' Resets the form to insert mode; it runs on load, on Clear, on reactivation, and after
        ' each successful create, modify or delete.
        isInsert = True
        FillMonthCombo(cboExpDateMon, True)
        FillYearCombo(cboExpDateYr, True)
        FillDrugDosageFormCombo(cboDosageForm)
        FillDispenserID(cboDispenser)


        txtDrugName.Text = String.Empty
        txtChemicalName.Text = String.Empty
        txtManufacturer.Text = String.Empty
        txtGTIN.Text = String.Empty
        txtNDC.Text = String.Empty

        txtLotNo.Text = String.Empty
        ' Placeholder text; entering the box clears it, and if it is left in place the day
        ' validation rejects it because it is not a number.
        txtExpDateDay.Text = "Day"
        txtIntakeInstr.Text = String.Empty
        txtDrugStrength.Text = String.Empty
        txtMaxQtyPerBottle.Text = String.Empty

        lblId.Visible = False

        ' GetFormValues reads this label's visibility to tell insert mode (id 0) from update mode
        ' (id taken from the label).
        lblDrugId.Visible = False
        SetModifyButton()
        cmdDelete.Enabled = False

    End Sub

    Private Sub txtExpDateDay_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExpDateDay.Enter
        txtExpDateDay.Text = String.Empty
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Initializer()
    End Sub

    Private Sub cboExpDateMon_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboExpDateMon.SelectedIndexChanged
     End Sub

    Private Sub cboExpDateMon_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboExpDateMon.Enter
        RemoveComboItem(cboExpDateMon, "Month")

    End Sub

    Private Sub SetModifyButton()
        ' The ampersand makes S or U the Alt-key mnemonic for the button.
        cmdModify.Text = IIf(isInsert, "&Submit", "&Update")
    End Sub

    Private Sub GetFormValues()

        Try
            If lblDrugId.Visible Then
                valDrugId = Convert.ToInt64(lblDrugId.Text.Trim)
            Else
                valDrugId = 0
            End If

            valDrugName = txtDrugName.Text.Trim
            valChemName = txtChemicalName.Text.Trim
            valManufacturer = txtManufacturer.Text.Trim
            valGTIN = txtGTIN.Text.Trim
            valNDC = txtNDC.Text.Trim
            valLotNo = txtLotNo.Text.Trim

            ' Day validation only checks 1 to 31, so a day such as 30 with February passes it but
            ' makes this constructor throw, and the user sees "operation Failed". An empty day or
            ' an unconverted "Year" or "Day" placeholder also fails here.
            valExpDate = New Date(CInt(cboExpDateYr.Text), CInt(GetMonthValue(cboExpDateMon.Text)), CInt(txtExpDateDay.Text.Trim))
            valDrugDosageForm = cboDosageForm.Text
            valIntakeDir = txtIntakeInstr.Text.Trim
            valDrugStrength = txtDrugStrength.Text.Trim
            valMaxQty = txtMaxQtyPerBottle.Text.Trim
            ' Only the first character of the dispenser text is kept, so the text "B2" stores "B";
            ' an empty combo throws here.
            valDispId = cboDispenser.Text.ToCharArray()(0).ToString()

        Catch ex As Exception
            ' Only the message travels on, and cmdModify_Click shows it after "operation Failed".
            Throw New Exception(ex.Message())
        End Try

    End Sub

    Private Sub SetFormValues()
        Dim modDate As Date

        ' Find searches by the table's primary key, so this needs that key to be the DrugId shown
        ' in the list; if no row matches, curRow is Nothing and the next line throws.
        curRow = ds.Tables("DrugMaster").Rows.Find(Convert.ToInt64(lblDrugId.Text))

        txtDrugName.Text = Convert.ToString(curRow.Item("DrugName"))
        txtChemicalName.Text = Convert.ToString(curRow.Item("ChemicalName"))
        txtManufacturer.Text = Convert.ToString(curRow.Item("Manufacturer"))
        txtGTIN.Text = Convert.ToString(curRow.Item("GTIN"))
        txtNDC.Text = Convert.ToString(curRow.Item("NDC"))
        txtLotNo.Text = Convert.ToString(curRow.Item("LotNo"))

        modDate = Convert.ToDateTime(curRow.Item("ExpDate"))
        txtExpDateDay.Text = CStr(modDate.Day)
        cboExpDateMon.Text = GetMonthKey(CStr(modDate.Month))
        cboExpDateYr.Text = CStr(modDate.Year)

        cboDosageForm.Text = Convert.ToString(curRow.Item("DosageForm"))
        txtIntakeInstr.Text = Convert.ToString(curRow.Item("IntakeInstr"))
        txtDrugStrength.Text = Convert.ToString(curRow.Item("DrugStrength"))
        txtMaxQtyPerBottle.Text = Convert.ToString(curRow.Item("MaxQtyPerBottle"))
        cboDispenser.Text = Convert.ToString(curRow.Item("Dispenser"))

    End Sub

    Private Sub Create()

        Dim row As DataRow
        Dim u As DrugDA
        Dim blnRC As Boolean

        row = ds.Tables("DrugMaster").NewRow
        ' In insert mode this is 0, because Initializer hides lblDrugId.
        row.Item("DrugId") = valDrugId
        row.Item("DrugName") = valDrugName
        row.Item("ChemicalName") = valChemName
        row.Item("Manufacturer") = valManufacturer
        row.Item("GTIN") = valGTIN
        row.Item("NDC") = valNDC
        row.Item("LotNo") = valLotNo
        row.Item("ExpDate") = valExpDate
        row.Item("DosageForm") = valDrugDosageForm
        row.Item("IntakeInstr") = valIntakeDir
        row.Item("DrugStrength") = valDrugStrength
        row.Item("MaxQtyPerBottle") = valMaxQty
        row.Item("Dispenser") = valDispId
        ' Adding the row marks it Added, which is the change u.Create sends from the data set.
        ds.Tables("DrugMaster").Rows.Add(row)

        u = New DrugDA
        Try
            ' If Create throws, blnRC is still False, so the Finally block removes the row before
            ' the exception reaches cmdModify_Click.
            blnRC = u.Create(ds)
        Finally
            ' A row that was not saved leaves the data set, so no later save sends it again.
            If Not blnRC Then row.RejectChanges()
        End Try
        If blnRC Then
            MsgBox("Drug Created Successfully")
            Initializer()
        Else
            MsgBox("Drug Creation Failed")
        End If
    End Sub

    Private Sub Modify()
        Dim u As DrugDA
        Dim blnRC As Boolean

        ' Writing into curRow marks it Modified in ds, which is what u.Modify sends.
        curRow("DrugName") = valDrugName
        curRow("ChemicalName") = valChemName
        curRow("Manufacturer") = valManufacturer
        curRow("GTIN") = valGTIN
        curRow("NDC") = valNDC
        curRow("LotNo") = valLotNo
        curRow("ExpDate") = valExpDate
        curRow("DosageForm") = valDrugDosageForm
        curRow("IntakeInstr") = valIntakeDir
        curRow("DrugStrength") = valDrugStrength
        curRow("MaxQtyPerBottle") = valMaxQty
        curRow("Dispenser") = valDispId

        u = New DrugDA
        blnRC = u.Modify(ds)

        If blnRC Then
            MsgBox("Drug Modified Successfully")
            Initializer()
            ' Only the name column of the matching list item is updated instead of rebuilding the
            ' list; curRow still points at the row because Initializer does not reset it.
            For iCtr As Integer = 0 To lvwTradeItem.Items.Count - 1
                If lvwTradeItem.Items(iCtr).Text = Convert.ToString(curRow.Item("DrugId")) Then
                    lvwTradeItem.Items(iCtr).SubItems(1).Text = Convert.ToString(curRow.Item("DrugName"))
                    Exit For
                End If

            Next iCtr

        Else
            MsgBox("Drug Modification Failed")
        End If
    End Sub

    Private Sub Delete()
        Dim u As DrugDA
        Dim blnRC As Boolean

        ' The row is only marked Deleted here; u.Delete sends the deletion, and a failed result
        ' restores the row with RejectChanges.
        curRow.Delete()

        u = New DrugDA
        ' If this call throws, the RejectChanges below is skipped and control goes to the handlers
        ' in cmdDelete_Click.
        blnRC = u.Delete(ds)
        If blnRC Then
            MsgBox("Drug Deleted Successfully")
            Initializer()
        Else
            curRow.RejectChanges()
            MsgBox("Drug Deletion Failed")
        End If
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ' OK is the default button, and only OK goes on to delete.
        If MsgBox("Do you really want to delete", MsgBoxStyle.OKCancel + MsgBoxStyle.DefaultButton1, "CMPO") = MsgBoxResult.Ok Then
            Try

                Delete()
                ' The list is rebuilt after a delete so the removed drug disappears.
                BuildListView()
                If Not instFrmOrderUpdate Is Nothing Then
                    instFrmOrderUpdate.ds = (New OrderDA).GetAll()
                End If
            Catch ex As System.Data.SqlClient.SqlException
                ' A database error here is shown as a possible reference from existing orders.
                MsgBox("Deletion Failed" & vbCrLf & "There may be orders for this drug")
            Catch ex As Exception
                MsgBox("Deletion Failed" & vbCrLf & ex.Message)
            End Try
        End If
    End Sub

    Private Sub cmdModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModify.Click
        Try
            GetFormValues()
            If isInsert Then
                Create()
                ' Only insert mode rebuilds the list; Modify updates the single changed item
                ' itself.
                BuildListView()
            Else
                Modify()
            End If
            ' The order form, when it exists, reloads its data and fields so it shows the changed
            ' catalog.
            If Not instFrmOrderUpdate Is Nothing Then
                instFrmOrderUpdate.ds = (New OrderDA).GetAll()
                instFrmOrderUpdate.SetFormValues()
            End If
        Catch ex As Exception
            MsgBox("operation Failed" & vbCrLf & ex.Message)
        End Try


    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
       ' The form is hidden, not closed, and the flag makes the next Activated reset the fields
       ' and reload the data.
       blnLoad = True
        Me.Hide()
    End Sub

    Private Sub lvwTradeItem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwTradeItem.SelectedIndexChanged
        With lvwTradeItem
            If .SelectedItems.Count > 0 Then
                ' Selecting an item switches to update mode and enables Delete before the row's
                ' values are copied into the fields.
                isInsert = False
                SetModifyButton()
                cmdDelete.Enabled = True
                lblDrugId.Visible = True


                ' Current Selection 
                lblDrugId.Text = .SelectedItems(0).Text
                lblId.Visible = True
                SetFormValues()

            End If
        End With
    End Sub

    Private Sub cboExpDateYr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboExpDateYr.Enter
        RemoveComboItem(cboExpDateYr, "Year")
    End Sub

    Private Sub txtMaxQtyPerBottle_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMaxQtyPerBottle.Validating
        Dim errMsg As String

        ' Validation is skipped when Exit or Clear is the active control, so the user can leave or
        ' reset with bad input in the box.
        If Me.ActiveControl Is Nothing OrElse (Me.ActiveControl.Name = cmdExit.Name Or Me.ActiveControl.Name = cmdClear.Name) Then
            Exit Sub
        End If

        errMsg = "Invalid Maximum Quantity"

        Try
            If txtMaxQtyPerBottle.Text.Trim() <> String.Empty Then
                ' An empty box passes; "-5" is rejected, and text such as "abc" or a value past
                ' the Int64 range throws and is rejected in the Catch.
                If Convert.ToInt64(txtMaxQtyPerBottle.Text.Trim()) < 0 Then e.Cancel = True
            End If
        Catch ex As Exception
            ' Catch Overflow Exception
            e.Cancel = True
        Finally
            If e.Cancel Then
                ' With Cancel set, focus stays in the box, and the whole text is selected for
                ' retyping.
                txtMaxQtyPerBottle.Select(0, txtMaxQtyPerBottle.Text.Length)
                ErrProvider1.SetError(txtMaxQtyPerBottle, errMsg)
            End If


        End Try
    End Sub

    Private Sub txtMaxQtyPerBottle_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxQtyPerBottle.Validated
        ' Runs only after validation passes, and clears any error icon left by an earlier failure.
        ErrProvider1.SetError(txtMaxQtyPerBottle, "")
    End Sub



    Private Sub txtExpDateDay_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtExpDateDay.Validating
        Dim errMsg As String

        If Me.ActiveControl Is Nothing OrElse (Me.ActiveControl.Name = cmdExit.Name Or Me.ActiveControl.Name = cmdClear.Name) Then
            Exit Sub
        End If

        errMsg = "Invalid Day"

        Try
            If txtExpDateDay.Text.Trim() <> String.Empty Then
                ' Accepts 1 to 31; for "0", "32" or the "Day" placeholder Cancel is set.
                If Convert.ToInt32(txtExpDateDay.Text.Trim()) <= 0 Or Convert.ToInt32(txtExpDateDay.Text.Trim()) > 31 Then e.Cancel = True
            End If
        Catch ex As Exception
            ' Catch Overflow Exception
            e.Cancel = True
        Finally
            If e.Cancel Then
                txtExpDateDay.Select(0, txtExpDateDay.Text.Length)
                ' The icon is placed left of the day box.
                ErrProvider1.SetIconAlignment(txtExpDateDay, ErrorIconAlignment.MiddleLeft)
                ErrProvider1.SetError(txtExpDateDay, errMsg)
            End If


        End Try
    End Sub

    Private Sub txtExpDateDay_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExpDateDay.Validated
        ErrProvider1.SetError(txtExpDateDay, "")
    End Sub

    Private Sub FrmDrugCatalogUpdate_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Set by Exit, so hiding and showing the form again resets the fields and reloads the
        ' drugs once.
        If blnLoad Then
            Initializer()
            ds = (New DrugDA).GetAll()
            BuildListView()
            blnLoad = False
        End If

    End Sub

End Class
End Namespace
