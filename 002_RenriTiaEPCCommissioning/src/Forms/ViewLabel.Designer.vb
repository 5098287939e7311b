Namespace Forms
    Partial Class ViewLabel
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Friend WithEvents lblShipFromName As System.Windows.Forms.Label
        Friend WithEvents Label5 As System.Windows.Forms.Label
        Friend WithEvents Label6 As System.Windows.Forms.Label
        Friend WithEvents Label7 As System.Windows.Forms.Label
        Friend WithEvents Label8 As System.Windows.Forms.Label
        Friend WithEvents lblShipToName As System.Windows.Forms.Label
        Friend WithEvents lblSSCC As System.Windows.Forms.Label
        Friend WithEvents Label9 As System.Windows.Forms.Label
        Friend WithEvents lblContentName As System.Windows.Forms.Label
        Friend WithEvents lblContentDesc As System.Windows.Forms.Label
        Friend WithEvents lblWt As System.Windows.Forms.Label
        Friend WithEvents lblDimension As System.Windows.Forms.Label
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents lblCarrierName As System.Windows.Forms.Label
        Friend WithEvents lblTrackBolLabel As System.Windows.Forms.Label
        Friend WithEvents lblTrackBol As System.Windows.Forms.Label
        Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
        Friend WithEvents cmdExit As System.Windows.Forms.Button
        Friend WithEvents cmdContinue As System.Windows.Forms.Button
        Friend WithEvents txtOutput As System.Windows.Forms.RichTextBox
        Friend WithEvents ErrProvider1 As System.Windows.Forms.ErrorProvider
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Panel1 = New System.Windows.Forms.Panel
            Me.lblTrackBol = New System.Windows.Forms.Label
            Me.lblTrackBolLabel = New System.Windows.Forms.Label
            Me.lblCarrierName = New System.Windows.Forms.Label
            Me.Label1 = New System.Windows.Forms.Label
            Me.lblDimension = New System.Windows.Forms.Label
            Me.lblWt = New System.Windows.Forms.Label
            Me.lblContentDesc = New System.Windows.Forms.Label
            Me.lblContentName = New System.Windows.Forms.Label
            Me.Label9 = New System.Windows.Forms.Label
            Me.lblSSCC = New System.Windows.Forms.Label
            Me.Label8 = New System.Windows.Forms.Label
            Me.Label7 = New System.Windows.Forms.Label
            Me.lblShipToName = New System.Windows.Forms.Label
            Me.Label6 = New System.Windows.Forms.Label
            Me.Label5 = New System.Windows.Forms.Label
            Me.lblShipFromName = New System.Windows.Forms.Label
            Me.Label4 = New System.Windows.Forms.Label
            Me.Label3 = New System.Windows.Forms.Label
            Me.Label2 = New System.Windows.Forms.Label
            Me.GroupBox2 = New System.Windows.Forms.GroupBox
            Me.cmdExit = New System.Windows.Forms.Button
            Me.cmdContinue = New System.Windows.Forms.Button
            Me.txtOutput = New System.Windows.Forms.RichTextBox
            Me.ErrProvider1 = New System.Windows.Forms.ErrorProvider
            Me.Panel1.SuspendLayout()
            Me.GroupBox2.SuspendLayout()
            Me.SuspendLayout()
            '
            'Panel1
            '
            Me.Panel1.BackColor = System.Drawing.Color.White
            Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.Panel1.Controls.Add(Me.lblTrackBol)
            Me.Panel1.Controls.Add(Me.lblTrackBolLabel)
            Me.Panel1.Controls.Add(Me.lblCarrierName)
            Me.Panel1.Controls.Add(Me.Label1)
            Me.Panel1.Controls.Add(Me.lblDimension)
            Me.Panel1.Controls.Add(Me.lblWt)
            Me.Panel1.Controls.Add(Me.lblContentDesc)
            Me.Panel1.Controls.Add(Me.lblContentName)
            Me.Panel1.Controls.Add(Me.Label9)
            Me.Panel1.Controls.Add(Me.lblSSCC)
            Me.Panel1.Controls.Add(Me.Label8)
            Me.Panel1.Controls.Add(Me.Label7)
            Me.Panel1.Controls.Add(Me.lblShipToName)
            Me.Panel1.Controls.Add(Me.Label6)
            Me.Panel1.Controls.Add(Me.Label5)
            Me.Panel1.Controls.Add(Me.lblShipFromName)
            Me.Panel1.Controls.Add(Me.Label4)
            Me.Panel1.Controls.Add(Me.Label3)
            Me.Panel1.Controls.Add(Me.Label2)
            Me.Panel1.Location = New System.Drawing.Point(0, 0)
            Me.Panel1.Name = "Panel1"
            Me.Panel1.Size = New System.Drawing.Size(384, 440)
            Me.Panel1.TabIndex = 0
            '
            'lblTrackBol
            '
            Me.lblTrackBol.Location = New System.Drawing.Point(160, 96)
            Me.lblTrackBol.Name = "lblTrackBol"
            Me.lblTrackBol.Size = New System.Drawing.Size(176, 16)
            Me.lblTrackBol.TabIndex = 19
            '
            'lblTrackBolLabel
            '
            Me.lblTrackBolLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblTrackBolLabel.Location = New System.Drawing.Point(160, 72)
            Me.lblTrackBolLabel.Name = "lblTrackBolLabel"
            Me.lblTrackBolLabel.Size = New System.Drawing.Size(208, 16)
            Me.lblTrackBolLabel.TabIndex = 18
            Me.lblTrackBolLabel.Text = "Carrier"
            '
            'lblCarrierName
            '
            Me.lblCarrierName.Location = New System.Drawing.Point(160, 32)
            Me.lblCarrierName.Name = "lblCarrierName"
            Me.lblCarrierName.Size = New System.Drawing.Size(176, 16)
            Me.lblCarrierName.TabIndex = 17
            Me.lblCarrierName.Text = "Carrier Name"
            '
            'Label1
            '
            Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.Location = New System.Drawing.Point(160, 8)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(112, 16)
            Me.Label1.TabIndex = 16
            Me.Label1.Text = "Carrier"
            '
            'lblDimension
            '
            Me.lblDimension.Location = New System.Drawing.Point(216, 280)
            Me.lblDimension.Name = "lblDimension"
            Me.lblDimension.Size = New System.Drawing.Size(144, 16)
            Me.lblDimension.TabIndex = 15
            Me.lblDimension.Text = "Dimension"
            '
            'lblWt
            '
            Me.lblWt.Location = New System.Drawing.Point(216, 248)
            Me.lblWt.Name = "lblWt"
            Me.lblWt.Size = New System.Drawing.Size(144, 16)
            Me.lblWt.TabIndex = 14
            Me.lblWt.Text = "Weight"
            '
            'lblContentDesc
            '
            Me.lblContentDesc.Location = New System.Drawing.Point(8, 280)
            Me.lblContentDesc.Name = "lblContentDesc"
            Me.lblContentDesc.Size = New System.Drawing.Size(128, 16)
            Me.lblContentDesc.TabIndex = 13
            Me.lblContentDesc.Text = "Content Desc"
            '
            'lblContentName
            '
            Me.lblContentName.Location = New System.Drawing.Point(8, 256)
            Me.lblContentName.Name = "lblContentName"
            Me.lblContentName.Size = New System.Drawing.Size(128, 16)
            Me.lblContentName.TabIndex = 12
            Me.lblContentName.Text = "Content Name"
            '
            'Label9
            '
            Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label9.Location = New System.Drawing.Point(8, 216)
            Me.Label9.Name = "Label9"
            Me.Label9.Size = New System.Drawing.Size(112, 24)
            Me.Label9.TabIndex = 11
            Me.Label9.Text = "Contents"
            '
            'lblSSCC
            '
            Me.lblSSCC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblSSCC.Location = New System.Drawing.Point(8, 376)
            Me.lblSSCC.Name = "lblSSCC"
            Me.lblSSCC.Size = New System.Drawing.Size(328, 16)
            Me.lblSSCC.TabIndex = 10
            '
            'Label8
            '
            Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label8.Location = New System.Drawing.Point(8, 344)
            Me.Label8.Name = "Label8"
            Me.Label8.Size = New System.Drawing.Size(336, 24)
            Me.Label8.TabIndex = 9
            Me.Label8.Text = "SERIAL SHIPPING CONTAINER"
            '
            'Label7
            '
            Me.Label7.BackColor = System.Drawing.Color.Black
            Me.Label7.Location = New System.Drawing.Point(0, 336)
            Me.Label7.Name = "Label7"
            Me.Label7.Size = New System.Drawing.Size(384, 4)
            Me.Label7.TabIndex = 8
            '
            'lblShipToName
            '
            Me.lblShipToName.Location = New System.Drawing.Point(8, 176)
            Me.lblShipToName.Name = "lblShipToName"
            Me.lblShipToName.Size = New System.Drawing.Size(128, 16)
            Me.lblShipToName.TabIndex = 7
            Me.lblShipToName.Text = "Ship To Name"
            '
            'Label6
            '
            Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label6.Location = New System.Drawing.Point(8, 144)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(112, 24)
            Me.Label6.TabIndex = 6
            Me.Label6.Text = "To"
            '
            'Label5
            '
            Me.Label5.BackColor = System.Drawing.Color.Black
            Me.Label5.Location = New System.Drawing.Point(0, 208)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(384, 4)
            Me.Label5.TabIndex = 5
            '
            'lblShipFromName
            '
            Me.lblShipFromName.Location = New System.Drawing.Point(8, 56)
            Me.lblShipFromName.Name = "lblShipFromName"
            Me.lblShipFromName.Size = New System.Drawing.Size(128, 16)
            Me.lblShipFromName.TabIndex = 4
            Me.lblShipFromName.Text = "Ship From Name"
            '
            'Label4
            '
            Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label4.Location = New System.Drawing.Point(8, 16)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(112, 24)
            Me.Label4.TabIndex = 3
            Me.Label4.Text = "From"
            '
            'Label3
            '
            Me.Label3.BackColor = System.Drawing.Color.Black
            Me.Label3.Location = New System.Drawing.Point(0, 136)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(384, 4)
            Me.Label3.TabIndex = 2
            '
            'Label2
            '
            Me.Label2.BackColor = System.Drawing.Color.Black
            Me.Label2.Location = New System.Drawing.Point(144, 0)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(3, 136)
            Me.Label2.TabIndex = 1
            '
            'GroupBox2
            '
            Me.GroupBox2.Controls.Add(Me.cmdExit)
            Me.GroupBox2.Controls.Add(Me.cmdContinue)
            Me.GroupBox2.Location = New System.Drawing.Point(16, 448)
            Me.GroupBox2.Name = "GroupBox2"
            Me.GroupBox2.Size = New System.Drawing.Size(344, 48)
            Me.GroupBox2.TabIndex = 11
            Me.GroupBox2.TabStop = False
            '
            'cmdExit
            '
            Me.cmdExit.CausesValidation = False
            Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.cmdExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.cmdExit.Location = New System.Drawing.Point(200, 16)
            Me.cmdExit.Name = "cmdExit"
            Me.cmdExit.TabIndex = 12
            Me.cmdExit.Text = "&Close"
            '
            'cmdContinue
            '
            Me.cmdContinue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.cmdContinue.Location = New System.Drawing.Point(40, 16)
            Me.cmdContinue.Name = "cmdContinue"
            Me.cmdContinue.TabIndex = 11
            Me.cmdContinue.Text = "&Print"
            '
            'txtOutput
            '
            Me.txtOutput.Location = New System.Drawing.Point(432, 16)
            Me.txtOutput.Name = "txtOutput"
            Me.txtOutput.Size = New System.Drawing.Size(328, 392)
            Me.txtOutput.TabIndex = 12
            Me.txtOutput.Text = "RichTextBox1"
            '
            'ErrProvider1
            '
            Me.ErrProvider1.ContainerControl = Me
            '
            'ViewLabel
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.BackColor = System.Drawing.SystemColors.Control
            Me.CancelButton = Me.cmdExit
            Me.ClientSize = New System.Drawing.Size(384, 509)
            Me.Controls.Add(Me.txtOutput)
            Me.Controls.Add(Me.GroupBox2)
            Me.Controls.Add(Me.Panel1)
            Me.MaximizeBox = False
            Me.Name = "ViewLabel"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "View Label"
            Me.Panel1.ResumeLayout(False)
            Me.GroupBox2.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
