Option Strict On

Imports RenriTia.EPCCommissioning.EPCEntity
Imports System.Data
Imports System.Data.SqlClient

Namespace EPCEntity
  ''' <summary>
  ''' One product in the catalog, with create, list, modify and delete through stored commands. The
  ''' catalog id selects the row for Modify and Delete.
  ''' </summary>
  Public Class ProductCatalog

    'name of the DataSet
    Private DATASET_NAME As String = "ProcuctCatalog"

    'Properties: Primary Key(Product Catalog ID)
    Private prdCatalogId As Long
    Public Property ProductCatalogID() As Long
      Get
        Return prdCatalogId
      End Get
      Set(ByVal Value As Long)
        prdCatalogId = Value
      End Set
    End Property

    'Properties: Product Name
    Private prdName As String = String.Empty
    Public Property Name() As String
      Get
        Return prdName
      End Get
      Set(ByVal Value As String)
        prdName = Value
      End Set
    End Property

    'Properties: Product Description
    Private prdDesc As String = String.Empty
    Public Property Description() As String
      Get
        Return prdDesc
      End Get
      Set(ByVal Value As String)
        prdDesc = Value
      End Set
    End Property

    'Properties: UPC Code
    Private prdUPCCode As String = String.Empty
    Public Property UPCCode() As String
      Get
        Return prdUPCCode
      End Get
      Set(ByVal Value As String)
        prdUPCCode = Value
      End Set
    End Property

    'Properties: Unit Of Measurement
    Private prdUnitOfMeasure As String = String.Empty
    Public Property UnitOfMeasurememt() As String
      Get
        Return prdUnitOfMeasure
      End Get
      Set(ByVal Value As String)
        prdUnitOfMeasure = Value
      End Set
    End Property

    'Properties: Quantity
    Private prdQty As Single = 0
    ''' <summary>
    ''' Quantity is kept as a Single but exposed as a Long. After its starting value of 0, the field
    ''' only changes through this setter, so it always holds a whole number. Above 16,777,216,
    ''' though, not every whole number fits: 16,777,217 is stored as 16,777,216.
    ''' </summary>
    Public Property Quantity() As Long
      Get
        Return CType(prdQty, Long)
      End Get
      Set(ByVal Value As Long)
        prdQty = Value
      End Set
    End Property

    'Properties: Manufacturer Item Number
    Private prdMfrItmNo As String = String.Empty
    Public Property ManufacturerItemNumber() As String
      Get
        Return prdMfrItmNo
      End Get
      Set(ByVal Value As String)
        prdMfrItmNo = Value
      End Set
    End Property

    'Properties: Shipping Instructions
    Private prdShpIntstr As String = String.Empty
    Public Property ShippingInstructions() As String
      Get
        Return prdShpIntstr
      End Get
      Set(ByVal Value As String)
        prdShpIntstr = Value
      End Set
    End Property


    ' The replacement parameters for the SQL statement
    Private PRODUCTID_PARAM As String = "@productId"    'param name for ProductId
    Private PRODUCTNAME_PARAM As String = "@productName" 'param name for ProductName
    Private PRODUCTDESC_PARAM As String = "@productDesc"  'param name for ProductDescription
    Private PRODUCTUPCCODE_PARAM As String = "@productUPCCode"  'param name for ProductUPCCode
    Private PRODUCTUNITOFMEASURE_PARAM As String = "@productUnitOfMeasure"   'param name for ProductUnitOfMeasurement
    Private PRODUCTQTY_PARAM As String = "@productQty"  'param name for ProductQuantity
    Private PRODUCTMFRITMNO_PARAM As String = "@productItmNo"   'param name for ProductManufacturerItemNumuber
    Private PRODUCTSHPINTSTR_PARAM As String = "@productShpIntstr"  'param name for ProductShippingInstructions

    '*************************************************************
    '
    ' This section contains constants used in this class
    ' to specify the length of properties
    '
    '*************************************************************
    'Length of the ProductId
    Private PRODUCTID_LEN As Integer = 0
    'Length of the Product Name
    Private PRODUCTNAME_LEN As Integer = 20
    'Length of the ProductDescription
    Private PRODUCTDESC_LEN As Integer = 20
    'Length of the ProductUPCCode
    Private PRODUCTUPCCODE_LEN As Integer = 20
    'Length of the ProductUnitOfMeasurement
    Private PRODUCTUNITOFMEASURE_LEN As Integer = 20
    'Length of the ProductQuantity
    Private PRODUCTQTY_LEN As Integer = 0
    'Length of the ProductManufacturerItemNumuber
    Private PRODUCTMFRITMNO_LEN As Integer = 20
    'Length of the ProductShippingInstructions
    Private PRODUCTSHPINTSTR_LEN As Integer = 20


    'Creates a new Product in the database
    'Values are passed to the method via the corresponding properties
    'Inputs : None
    '*************************************************************

    Public Sub Create()

      Dim sqlCmd As New SqlCommand
      Dim sqlConn As SqlConnection

      ' Seven slots, indexes 0 to 6; the catalog id is not sent.
      Dim params(6) As SqlParameter 'Array holds parameters in the create procedure
      Dim numberOfRowsAffected As Integer


      'instantiate database connection
      sqlConn = DataAccessHelper.ConnectDB()

      ' Every VarChar here has size 20, so a name, description or shipping instruction longer than
      ' 20 characters is cut to 20 before it is sent, with no error.
      params(0) = New SqlParameter(PRODUCTNAME_PARAM, SqlDbType.VarChar, PRODUCTNAME_LEN)
      params(0).Value = prdName
      params(1) = New SqlParameter(PRODUCTDESC_PARAM, SqlDbType.VarChar, PRODUCTDESC_LEN)
      params(1).Value = prdDesc
      params(2) = New SqlParameter(PRODUCTUPCCODE_PARAM, SqlDbType.VarChar, PRODUCTUPCCODE_LEN)
      params(2).Value = prdUPCCode
      params(3) = New SqlParameter(PRODUCTUNITOFMEASURE_PARAM, SqlDbType.VarChar, PRODUCTUNITOFMEASURE_LEN)
      params(3).Value = prdUnitOfMeasure
      params(4) = New SqlParameter(PRODUCTQTY_PARAM, SqlDbType.Float, PRODUCTQTY_LEN)
      ' The Single field goes out as a SQL float, not the Long returned by Quantity; the value
      ' stays whole because the setter only accepts a Long.
      params(4).Value = prdQty
      params(5) = New SqlParameter(PRODUCTMFRITMNO_PARAM, SqlDbType.VarChar, PRODUCTMFRITMNO_LEN)
      params(5).Value = prdMfrItmNo
      params(6) = New SqlParameter(PRODUCTSHPINTSTR_PARAM, SqlDbType.VarChar, PRODUCTSHPINTSTR_LEN)
      params(6).Value = prdShpIntstr

      'prepare sqlCommand by calling prepareCommand method
      DataAccessHelper.PrepareCommand(sqlConn, sqlCmd, SQLHelper.SQLCreateProductCatalog, params)

      'execute the command
      Try
        numberOfRowsAffected = sqlCmd.ExecuteNonQuery()
      Finally
        'clear the parameters collection of this command object
        sqlCmd.Parameters.Clear()

        'dispose the sqlCommand reference variable
        sqlCmd.Dispose()

        'disconnect from database
        DataAccessHelper.DisconnectDB()
      End Try




    End Sub

    '*************************************************************
    '
    ' Returns all stored Product details in form of a dataset
    ' Inputs: None
    ' outputs: Dataset containing Product details
    '
    '*************************************************************

    Public Function GetAll() As DataSet

      ' Create a new DataSet object to fill it with DataRows
      Dim ds As New DataSet

      Dim da As New SqlDataAdapter
      'instantiate sqlCommand
      Dim sqlCmd As New SqlCommand
      Dim sqlConn As SqlConnection

      Try
        'instantiate database connection
        sqlConn = DataAccessHelper.ConnectDB()

        'prepare sqlCommand by calling prepareCommand method
        DataAccessHelper.PrepareCommand(sqlConn, sqlCmd, SQLHelper.SQLGetProductCatalog)


        da.SelectCommand = sqlCmd

        ' The table is named from DATASET_NAME exactly as spelled there, "ProcuctCatalog", and
        ' callers must use that spelling to find it.
        da.Fill(ds, DATASET_NAME)
      Catch ex As Exception
        ' Any failure while connecting, preparing or filling is rethrown as "Unable to populate
        ' DataSet 'ProcuctCatalog'", with the original error kept as InnerException.
        Throw New Exception("Unable to populate DataSet '" & DATASET_NAME & "'", ex)
      Finally
        da.Dispose()
        sqlCmd.Dispose()

        'disconnect from database
        DataAccessHelper.DisconnectDB()
      End Try

      Return ds

    End Function

    ''' <summary>
    ''' Sends the same seven fields as Create plus the catalog id, so ProductCatalogID must be set
    ''' to the row being changed. An id that matches no row makes ExecuteNonQuery return 0 without
    ''' throwing.
    ''' </summary>
    Public Sub Modify()

      Dim sqlCmd As New SqlCommand
      Dim sqlConn As SqlConnection

      Dim params(7) As SqlParameter 'Aray holds parameters in the create procedure
      Dim numberOfRowsAffected As Integer


      'instantiate database connection
      sqlConn = DataAccessHelper.ConnectDB()

      params(0) = New SqlParameter(PRODUCTNAME_PARAM, SqlDbType.VarChar, PRODUCTNAME_LEN)
      params(0).Value = prdName
      params(1) = New SqlParameter(PRODUCTDESC_PARAM, SqlDbType.VarChar, PRODUCTDESC_LEN)
      params(1).Value = prdDesc
      params(2) = New SqlParameter(PRODUCTUPCCODE_PARAM, SqlDbType.VarChar, PRODUCTUPCCODE_LEN)
      params(2).Value = prdUPCCode
      params(3) = New SqlParameter(PRODUCTUNITOFMEASURE_PARAM, SqlDbType.VarChar, PRODUCTUNITOFMEASURE_LEN)
      params(3).Value = prdUnitOfMeasure
      params(4) = New SqlParameter(PRODUCTQTY_PARAM, SqlDbType.Float, PRODUCTQTY_LEN)
      params(4).Value = prdQty
      params(5) = New SqlParameter(PRODUCTMFRITMNO_PARAM, SqlDbType.VarChar, PRODUCTMFRITMNO_LEN)
      params(5).Value = prdMfrItmNo
      params(6) = New SqlParameter(PRODUCTSHPINTSTR_PARAM, SqlDbType.VarChar, PRODUCTSHPINTSTR_LEN)
      params(6).Value = prdShpIntstr
      ' The id takes the last slot, index 7, after the same seven fields Create sends, in the same
      ' order.
      params(7) = New SqlParameter(PRODUCTID_PARAM, SqlDbType.BigInt, PRODUCTID_LEN)
      params(7).Value = prdCatalogId


      'prepare sqlCommand by calling prepareCommand method
      DataAccessHelper.PrepareCommand(sqlConn, sqlCmd, SQLHelper.SQLModifyProductCatalog, params)

      'execute the command
      Try
        numberOfRowsAffected = sqlCmd.ExecuteNonQuery()
      Finally
        'clear the parameters collection of this command object
        sqlCmd.Parameters.Clear()

        'dispose the sqlCommand reference variable
        sqlCmd.Dispose()

        'disconnect from database
        DataAccessHelper.DisconnectDB()
      End Try


    End Sub

    ''' <summary>
    ''' Only ProductCatalogID is read. An instance whose id was never set sends 0.
    ''' </summary>
    Public Sub Delete()

      Dim sqlCmd As New SqlCommand
      Dim sqlConn As SqlConnection

      Dim param As SqlParameter
      Dim numberOfRowsAffected As Integer

      'instantiate database connection
      sqlConn = DataAccessHelper.ConnectDB()

      param = New SqlParameter(PRODUCTID_PARAM, SqlDbType.BigInt, PRODUCTID_LEN)
      param.Value = prdCatalogId

      'prepare sqlCommand by calling prepareCommand method
      DataAccessHelper.PrepareCommand(sqlConn, sqlCmd, SQLHelper.SQLDeleteProductCatalog, param)

      'execute the command
      Try
        numberOfRowsAffected = sqlCmd.ExecuteNonQuery()
      Finally
        'clear the parameters collection of this command object
        sqlCmd.Parameters.Clear()

        'dispose the sqlCommand reference variable
        sqlCmd.Dispose()

        'disconnect from database
        DataAccessHelper.DisconnectDB()
      End Try

    End Sub

  End Class
End Namespace
