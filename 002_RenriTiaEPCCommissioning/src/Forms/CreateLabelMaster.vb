' Lets the user define a label master from a name, a ship-to address, a ship-from address, a
' carrier and a UCC code type. On load, the three address comboboxes are bound to the first table
' of each entity's GetAll data set, and the UCC list is filled with two fixed entries. On submit,
' GetFormValues copies the controls into the private fields, and ValidateData then checks those
' fields, so the two must run in that order. A valid entry becomes a LabelMaster that is created,
' and the form is then disposed.
Imports RenriTia.EPCCommissioning.EPCEntity

Namespace Forms
Public Class CreateLabelMaster
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Private Member Fields "

    Private valName As String
    Private valShipToAdd As String
    ''' <summary>
    ''' The ship-to id is held as text while the other ids are Long, so it is converted to Double
    ''' for the range check and to Long when the label is built.
    ''' </summary>
    Private valShipFromAdd As Long
    Private valCarrier As Long
    Private valUccCd As String

#End Region

#Region " Methods "

    Private Sub CreateLabelMaster_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dsAddress As DataSet

        'Populate ShipToAdd combobox
        dsAddress = (New ShipToAddress).GetAll()
        ' ValueMember must name the id column returned by GetAll, because submit reads
        ' SelectedValue as that id.
        With cboShipToAdd
            .DataSource = dsAddress.Tables(0)
            .ValueMember = "Ship_To_Id"
            .DisplayMember = "Name"
        End With
        dsAddress = Nothing

        'Populate ShipFromAdd combobox
        dsAddress = (New ShipFromAddress).GetAll()
        With cboShipFromAdd
            .DataSource = dsAddress.Tables(0)
            .ValueMember = "Ship_From_Id"
            .DisplayMember = "Name"
        End With
        dsAddress = Nothing

        'Populate Carrier combobox
        dsAddress = (New CarrierAddress).GetAll()
        With cboCarrier
            .DataSource = dsAddress.Tables(0)
            .ValueMember = "Carrier_Address_Id"
            .DisplayMember = "Name"
        End With
        dsAddress = Nothing

        'Populate UCC Code combobox
        With cboUCC_Cd
            .Items.Add("SSCC-18")
            .Items.Add("SGTIN")
        End With

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Dispose()
    End Sub

    Private Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSubmit.Click

        'Get the form values
        GetFormValues()

        'Validate the data
        If Me.ValidateData() Then
            Dim mLabel As New LabelMaster
            With mLabel
                .Name = valName
                .ShipToAddress = CType(valShipToAdd, Long)
                .ShipFromAddress = valShipFromAdd
                .Carrier = valCarrier
                .UccCd = valUccCd
                .Create()
            End With
            MsgBox("Label added successfully")
            Me.Dispose()
        Else
            MsgBox("One or more mandatory fields does't contain data")
        End If

    End Sub

    Private Sub GetFormValues()
        valName = txtName.Text.Trim() 'Get the name
        ' With no selection, SelectedValue is Nothing and Convert.ToInt64 yields 0, which
        ' ValidateData rejects.
        valShipToAdd = Convert.ToInt64(cboShipToAdd.SelectedValue) 'Get the ship to address
        valShipFromAdd = Convert.ToInt64(cboShipFromAdd.SelectedValue) 'Get the ship from address
        valCarrier = Convert.ToInt64(cboCarrier.SelectedValue) 'Get the carrier
        valUccCd = cboUCC_Cd.Text.Trim() 'Get the UCC code
    End Sub

    Private Function ValidateData() As Boolean
        Dim validationFlag As Boolean = False
        ' Any id of zero or less, or a blank name or UCC code, fails. For example, with no carrier
        ' chosen, valCarrier is 0 and the form is refused.
        If CType(valShipToAdd, Double) <= 0 Or valShipFromAdd <= 0 Or valCarrier <= 0 Or valUccCd = String.Empty Or valName = String.Empty Then
            validationFlag = False
        Else
            validationFlag = True
        End If
        Return validationFlag
    End Function

#End Region

    Private Sub cboUCC_Cd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUCC_Cd.SelectedIndexChanged
        If cboUCC_Cd.Text = "SGTIN" Then
            MsgBox("The application currently doesn't support this option")
            ' Clearing the selection empties Text, so validation fails until SSCC-18 is chosen.
            ' The event raised by this reset sees empty text and does not repeat the message.
            cboUCC_Cd.SelectedIndex = -1
        End If
    End Sub
End Class
End Namespace
