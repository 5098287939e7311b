Option Strict On

Imports RenriTia.EPCCommissioning.EPCEntity
Imports System.Data
Imports System.Data.SqlClient

Namespace EPCEntity
 ''' <summary>
 ''' A shipping label header with a name, a code, both addresses and the carrier. The addresses and
 ''' carrier are held as Long keys and sent as BigInt, not as text. Items belonging to a label are
 ''' read through GetDetailsByLabelId.
 ''' </summary>
 Public Class LabelMaster

    'name of the DataSet
    Private DATASET_NAME As String = "LabelMaster"

    'Properties Declaration: Label Master ID
    Private labelMasterId As Long
    ''' <summary>
    ''' Create never sends this id, and GetDetailsByLabelId does not read it either.
    ''' </summary>
    Public Property LabelID() As Long
      Get
        Return labelMasterId
      End Get
      Set(ByVal Value As Long)
        labelMasterId = Value
      End Set
    End Property

    'Properties Declaration: Ship To Address
    Private shpToAddr As Long
    Public Property ShipToAddress() As Long
      Get
        Return shpToAddr
      End Get
      Set(ByVal Value As Long)
        shpToAddr = Value
      End Set
    End Property

    'Properties Declaration: Ship From Address
    Private shpFromAddr As Long
    Public Property ShipFromAddress() As Long
      Get
        Return shpFromAddr
      End Get
      Set(ByVal Value As Long)
        shpFromAddr = Value
      End Set
    End Property

    'Properties Declaration: Carrier
    Private labelCarrier As Long
    Public Property Carrier() As Long
      Get
        Return labelCarrier
      End Get
      Set(ByVal Value As Long)
        labelCarrier = Value
      End Set
    End Property

    'Properties Declaration: UCC Cd
    Private labelUccCd As String = String.Empty
    Public Property UccCd() As String
      Get
        Return labelUccCd
      End Get
      Set(ByVal Value As String)
        labelUccCd = Value
      End Set
    End Property


    'Properties Declaration: Label Name
    Private labelName As String = String.Empty
    Public Property Name() As String
      Get
        Return labelName
      End Get
      Set(ByVal Value As String)
        labelName = Value
      End Set
    End Property


    'parameter for passing labelMaster Id
    Private LABELMASTERID_PARAM As String = "@labelMasterId"
    'parameter for passing Ship To Address
    Private SHPTOADDR_PARAM As String = "@shpToAddr"
    'parameter for passing Ship From Address
    Private SHPFROMADDR_PARAM As String = "@shpFromAddr"
    'parameter for passing Label Carrier
    Private LABELCARRIER_PARAM As String = "@labelCarrier"
    'parameter for passing UCC Code
    Private LABELUCCCD_PARAM As String = "@labelUccCd"
    'parameter for holding Label Name parameter 
    Private LABELNAME_PARAM As String = "@labelName"

    'The following constants define the length of the properties
    'Length of the Label Master ID
    Private LABELMASTERID_LEN As Integer = 0

    'Length of the Ship To Address
    Private SHPTOADDR_LEN As Integer = 0

    'Length of the Ship From Address
    Private SHPFROMADDR_LEN As Integer = 0

    'Length of the Carrier
    Private LABELCARRIER_LEN As Integer = 0

    'Length of the UCC Code
    Private LABELUCCCD_LEN As Integer = 20

    'length of the Label Name 
    Private LABELNAME_LEN As Integer = 30

    '*************************************************************
    ' Create new Label in the database
    ' Values of all essential fileds are passed 
    ' to the method via the corresponding properties
    ' 
    '*************************************************************
    Public Sub Create()

      Dim sqlCmd As New SqlCommand
      Dim sqlConn As SqlConnection

      ' Five slots, indexes 0 to 4, one for every field except the label id.
      Dim params(4) As SqlParameter 'Aray holds parameters in the create procedure
      Dim numberOfRowsAffected As Integer


      'instantiate database connection
      sqlConn = DataAccessHelper.ConnectDB()


      ' A name longer than 30 characters is cut to 30 before it is sent, and the UCC code below is
      ' cut at 20. Empty strings are sent as empty, not as NULL.
      params(0) = New SqlParameter(LABELNAME_PARAM, SqlDbType.VarChar, LABELNAME_LEN)
      params(0).Value = labelName
      params(1) = New SqlParameter(SHPTOADDR_PARAM, SqlDbType.BigInt, SHPTOADDR_LEN)
      params(1).Value = shpToAddr
      params(2) = New SqlParameter(SHPFROMADDR_PARAM, SqlDbType.BigInt, SHPFROMADDR_LEN)
      params(2).Value = shpFromAddr
      params(3) = New SqlParameter(LABELCARRIER_PARAM, SqlDbType.BigInt, LABELCARRIER_LEN)
      params(3).Value = labelCarrier
      params(4) = New SqlParameter(LABELUCCCD_PARAM, SqlDbType.VarChar, LABELUCCCD_LEN)
      params(4).Value = labelUccCd


      'prepare sqlCommand by calling prepareCommand method
      DataAccessHelper.PrepareCommand(sqlConn, sqlCmd, SQLHelper.SQLCreateLabelMaster, params)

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

    '
    ' gets all of the Label Master and its items.
    '
    Public Function GetDetailsByLabelId(ByVal paramLabelId As Long) As DataSet
      ' Create a new DataSet object to fill it with DataRows
      Dim ds As New DataSet

      Dim da As New SqlDataAdapter
      'instantiate sqlCommand
      Dim sqlCmd As New SqlCommand
      Dim sqlConn As SqlConnection

      Dim param As SqlParameter
      'instantiate database connection
      sqlConn = DataAccessHelper.ConnectDB()

      'create parameters
      param = New SqlParameter(LABELMASTERID_PARAM, SqlDbType.BigInt, LABELMASTERID_LEN)
      ' Looks up the label given in the argument rather than the one held in the LabelID property,
      ' so one instance can read any label.
      param.Value = paramLabelId

      'prepare sqlCommand by calling prepareCommand method
      DataAccessHelper.PrepareCommand(sqlConn, sqlCmd, SQLHelper.SQLGetLabelDetailsByLabelId, param)


      da.SelectCommand = sqlCmd

      ' The first result set becomes the table LabelMasterDetails. If the command returns more,
      ' the adapter names them LabelMasterDetails1, LabelMasterDetails2 and so on.
      Try
        da.Fill(ds, "LabelMasterDetails")
      Finally
        da.Dispose()
        sqlCmd.Dispose()

        'disconnect from database
        DataAccessHelper.DisconnectDB()
      End Try

      Return ds

    End Function

    ''' <summary>
    ''' Returns every label master in one table named from DATASET_NAME, so callers read
    ''' ds.Tables("LabelMaster").
    ''' </summary>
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
        DataAccessHelper.PrepareCommand(sqlConn, sqlCmd, SQLHelper.SQLGetLabel)


        da.SelectCommand = sqlCmd

        da.Fill(ds, DATASET_NAME)
      Catch ex As Exception
        ' Any failure while connecting, preparing or filling is rethrown as "Unable to populate
        ' DataSet 'LabelMaster'", with the first error kept as InnerException.
        Throw New Exception("Unable to populate DataSet '" & DATASET_NAME & "'", ex)
      Finally
        da.Dispose()
        sqlCmd.Dispose()

        'disconnect from database
        DataAccessHelper.DisconnectDB()
      End Try

      Return ds

    End Function
  End Class

End Namespace
