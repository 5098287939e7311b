Option Strict On

Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' One item on a shipping label, linking a label master to a product catalog entry along with its
''' order, tracking, weight and code values. Create is the only method here that talks to the
''' database.
''' </summary>
Public Class LabelItem

  '--- Properties

  ' Label Item ID
  Private labelItmId As Long
  ''' <summary>
  ''' Create never sends this value, so setting it before Create has no effect on the new row.
  ''' </summary>
  Public Property LabelItemId() As Long
    Get
      Return labelItmId
    End Get
    Set(ByVal Value As Long)
      labelItmId = Value
    End Set
  End Property

  ' Label Master ID
  Private labelMstId As Long
  Public Property LabelMasterId() As Long
    Get
      Return labelMstId
    End Get
    Set(ByVal Value As Long)
      labelMstId = Value
    End Set
  End Property

  ' Product Catalog ID
  Private labelProdCatId As Long
  Public Property ProductCatalogId() As Long
    Get
      Return labelProdCatId
    End Get
    Set(ByVal Value As Long)
      labelProdCatId = Value
    End Set
  End Property

  ' Purchase Order
  Private labelPO As String = String.Empty
  Public Property PurchaseOrder() As String
    Get
      Return labelPO
    End Get
    Set(ByVal Value As String)
      labelPO = Value
    End Set
  End Property

  ' Bill of Landing
  Private labelBOL As String = String.Empty
  Public Property BillOfLanding() As String
    Get
      Return labelBOL
    End Get
    Set(ByVal Value As String)
      labelBOL = Value
    End Set
  End Property

  ' Track Number
  Private labelTrackNo As String = String.Empty
  Public Property TrackNumber() As String
    Get
      Return labelTrackNo
    End Get
    Set(ByVal Value As String)
      labelTrackNo = Value
    End Set
  End Property

  ' Weight
  Private labelWt As Single
  ''' <summary>
  ''' The weight is held as a Single but sent as a SQL float, so only about seven significant
  ''' digits survive. For example, 12.3 reaches the database as 12.300000190734863.
  ''' </summary>
  Public Property Weight() As Single
    Get
      Return labelWt
    End Get
    Set(ByVal Value As Single)
      labelWt = Value
    End Set
  End Property

  ' Size
  Private labelSize As String = String.Empty
  Public Property Size() As String
    Get
      Return labelSize
    End Get
    Set(ByVal Value As String)
      labelSize = Value
    End Set
  End Property

  ' Shipping Type
  Private labelShpType As String = String.Empty
  Public Property ShippingType() As String
    Get
      Return labelShpType
    End Get
    Set(ByVal Value As String)
      labelShpType = Value
    End Set
  End Property

  ' SSCC
  Private labelSSCC As String = String.Empty
  Public Property SSCC() As String
    Get
      Return labelSSCC
    End Get
    Set(ByVal Value As String)
      labelSSCC = Value
    End Set
  End Property

  ' GTIN
  Private labelGTIN As String = String.Empty
  Public Property GTIN() As String
    Get
      Return labelGTIN
    End Get
    Set(ByVal Value As String)
      labelGTIN = Value
    End Set
  End Property


  '*************************************************************
  '
  ' This section contains constants used in this class
  '
  '*************************************************************
  'parameter for passing the LabelItem Id value
  Private LABELITEMID_PARAM As String = "@labelItemId" 'param name for LabelItemId
  'parameter for passing the LabelMaster Id value
  Private LABELMSTID_PARAM As String = "@labelMstId"
  'parameter for passing the ProductCatalog Id value
  Private LABELPCID_PARAM As String = "@labelPCId"
  'parameter for passing the Purchase Order value
  Private LABELPO_PARAM As String = "@labelPO"
  'parameter for passing the Bill Of Lading value
  Private LABELBOL_PARAM As String = "@labelBOL"
  'parameter for passing the Track Number value
  Private LABELTRACKNO_PARAM As String = "@labelTrackNo"
  'parameter for passing the Weight value
  Private LABELWT_PARAM As String = "@labelWt"
  'parameter for passing the Size value
  Private LABELSZ_PARAM As String = "@labelSz"
  'parameter for passing the Shipping Type value
  Private LABELSHPTYPE_PARAM As String = "@labelShpType"
  'parameter for passing the SSCC value
  Private LABELSSCC_PARAM As String = "@labelSSCC"
  'parameter for passing the GTIN value
  Private LABELGTIN_PARAM As String = "@labelGTIN"

  'Lengths of various properties
  'Length of the Label Item ID
  Private LABELITEMID_LEN As Integer = 0
  'Length of the Label Master ID
  Private LABELMSTID_LEN As Integer = 0
  'Length of the  Product Catalog ID
  Private LABELPCID_LEN As Integer = 0
  'Length of the Purchase Order
  Private LABELPO_LEN As Integer = 20
  'Length of the Bill Of Lading
  Private LABELBOL_LEN As Integer = 20
  'Length of the Track Number
  Private LABELTRACKNO_LEN As Integer = 20
  'Length of the Weight
  Private LABELWT_LEN As Integer = 0
  'Length of the Size
  Private LABELSZ_LEN As Integer = 20
  'Length of the Shipping Type
  Private LABELSHPTYPE_LEN As Integer = 20
  'Length of the SSCC
  Private LABELSSCC_LEN As Integer = 20
  'Length of the GTIN
  Private LABELGTIN_LEN As Integer = 20

  '*************************************************************
  '
  ' Create new Label in the database
  ' Values of ProductCatalog ID and Label Master ID are passed 
  ' to the method via 
  ' the corresponding properties. Label Item ID is auto 
  ' incremented and hence no value is passed via parameter
  ' 
  '*************************************************************
  Public Sub Create()

    Dim sqlCmd As New SqlCommand
    Dim sqlConn As SqlConnection

    ' Ten slots, indexes 0 to 9, one for every field except LabelItemId. Every slot is filled
    ' below, so adding a parameter means raising this bound too.
    Dim params(9) As SqlParameter 'Aray holds parameters in the create procedure
    Dim numberOfRowsAffected As Integer


    'instantiate database connection
    sqlConn = DataAccessHelper.ConnectDB()


    ' Size 0 is ignored for BigInt and Float because they are fixed-length types; only the
    ' VarChar sizes limit what is sent.
    params(0) = New SqlParameter(LABELMSTID_PARAM, SqlDbType.BigInt, LABELMSTID_LEN)
    params(0).Value = labelMstId
    params(1) = New SqlParameter(LABELPCID_PARAM, SqlDbType.BigInt, LABELPCID_LEN)
    params(1).Value = labelProdCatId
    ' A VarChar parameter with a size sends at most that many characters. A purchase order
    ' longer than 20 characters is cut to 20 silently rather than rejected.
    params(2) = New SqlParameter(LABELPO_PARAM, SqlDbType.VarChar, LABELPO_LEN)
    params(2).Value = labelPO
    params(3) = New SqlParameter(LABELBOL_PARAM, SqlDbType.VarChar, LABELBOL_LEN)
    ' These four optional codes are sent as NULL when empty. A property set to Nothing also
    ' equals String.Empty in a Visual Basic string comparison, so it becomes NULL too. Purchase
    ' order, size and shipping type are sent as empty strings instead.
    params(3).Value = IIf(labelBOL = String.Empty, DBNull.Value, labelBOL)
    params(4) = New SqlParameter(LABELTRACKNO_PARAM, SqlDbType.VarChar, LABELTRACKNO_LEN)
    params(4).Value = IIf(labelTrackNo = String.Empty, DBNull.Value, labelTrackNo)
    params(5) = New SqlParameter(LABELWT_PARAM, SqlDbType.Float, LABELWT_LEN)
    params(5).Value = labelWt
    params(6) = New SqlParameter(LABELSZ_PARAM, SqlDbType.VarChar, LABELSZ_LEN)
    params(6).Value = labelSize
    params(7) = New SqlParameter(LABELSHPTYPE_PARAM, SqlDbType.VarChar, LABELSHPTYPE_LEN)
    params(7).Value = labelShpType
    params(8) = New SqlParameter(LABELSSCC_PARAM, SqlDbType.VarChar, LABELSSCC_LEN)
    params(8).Value = IIf(labelSSCC = String.Empty, DBNull.Value, labelSSCC)
    params(9) = New SqlParameter(LABELGTIN_PARAM, SqlDbType.VarChar, LABELGTIN_LEN)
    params(9).Value = IIf(labelGTIN = String.Empty, DBNull.Value, labelGTIN)

    'prepare sqlCommand by calling prepareCommand method
    DataAccessHelper.PrepareCommand(sqlConn, sqlCmd, SQLHelper.SQLCreateLabelItem, params)

    'execute the command
    numberOfRowsAffected = sqlCmd.ExecuteNonQuery()

    'clear the parameters collection of this command object
    sqlCmd.Parameters.Clear()

    'dispose the sqlCommand reference variable
    sqlCmd.Dispose()

    'disconnect from database
    DataAccessHelper.DisconnectDB()

  End Sub


End Class
