' Holds one carrier's name, address, phone numbers and SCAC in memory and copies them to and from
' the database, using SQL text taken from SQLHelper. A caller sets the properties first, then
' calls Create, Modify or Delete. Each of these builds named parameters from the private fields,
' lets DataAccessHelper.PrepareCommand bind them to a command on the connection from ConnectDB,
' and runs it. In a Finally block each then clears and disposes the command and calls
' DisconnectDB. GetAll reads every row its select text returns into a new DataSet and never reads
' or changes the instance fields.
Imports System.Data.SqlClient

Namespace EPCEntity
Public Class CarrierAddress

#Region "Private Member Variable"

    ''' <summary>
    ''' Backing field for CarrierID; it stays 0 until set, and Modify and Delete send whatever it
    ''' holds as the row key.
    ''' </summary>
    Private carrierAddrId As Long
    Private carrierName As String
    Private carrierAddr1 As String
    Private carrierAddr2 As String
    Private carrierCity As String
    Private carrierState As String
    Private carrierZip As String
    Private carrierPhone1 As String
    Private carrierPhone2 As String
    Private GlobalLocNo As String
    Private carrierSCAC As String

    ''' <summary>
    ''' These names must match the placeholders in the SQLHelper statements, since SqlClient binds
    ''' parameters by name rather than by their position in the array.
    ''' </summary>
    Private CARRIERID_PARAM As String = "@carrierId"
    Private CARRIERNAME_PARAM As String = "@carrierName"
    Private CARRIERADDR1_PARAM As String = "@carrierAddr1"
    Private CARRIERADDR2_PARAM As String = "@carrierAddr2"
    Private CARRIERCITY_PARAM As String = "@carrierCity"
    Private CARRIERSTATE_PARAM As String = "@carrierState"
    Private CARRIERZIP_PARAM As String = "@carrierZip"
    Private CARRIERPHONE1_PARAM As String = "@carrierPhone1"
    Private CARRIERPHONE2_PARAM As String = "@carrierPhone2"
    Private CARRIERSCAC_PARAM As String = "@carrierSCAC"

    ''' <summary>
    ''' Sizes passed to each VarChar parameter; a string longer than its size is cut to that many
    ''' characters when sent. For the BigInt id the size is ignored because the type has a fixed
    ''' length.
    ''' </summary>
    Private CARRIERID_LEN As Integer = 0
    Private CARRIERNAME_LEN As Integer = 20
    Private CARRIERADDR1_LEN As Integer = 20
    Private CARRIERADDR2_LEN As Integer = 20
    Private CARRIERCITY_LEN As Integer = 20
    Private CARRIERSTATE_LEN As Integer = 20
    Private CARRIERZIP_LEN As Integer = 20
    Private CARRIERPHONE1_LEN As Integer = 20
    Private CARRIERPHONE2_LEN As Integer = 20
    Private CARRIERSCAC_LEN As Integer = 20

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Starts every text field as an empty string, so the String.Empty tests in Create and Modify
    ''' work and the fields that are passed straight through are never Nothing on an untouched
    ''' object.
    ''' </summary>
    Public Sub New()
        carrierName = String.Empty
        carrierAddr1 = String.Empty
        carrierAddr2 = String.Empty
        carrierCity = String.Empty
        carrierState = String.Empty
        carrierZip = String.Empty
        carrierPhone1 = String.Empty
        carrierPhone2 = String.Empty
        carrierSCAC = String.Empty
    End Sub

#End Region

#Region "Public Property"

    ''' <summary>
    ''' Key of the carrier row, and the only value Delete needs. Create does not send it and does
    ''' not read back a generated id, so it stays unchanged after Create.
    ''' </summary>
    Public Property CarrierID() As Long
        Get 'getProperty
            Return carrierAddrId
        End Get
        Set(ByVal value As Long) 'setProperty
            carrierAddrId = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return carrierName
        End Get
        Set(ByVal Value As String)
            carrierName = Value
        End Set
    End Property

    Public Property Address1() As String
        Get
            Return carrierAddr1
        End Get
        Set(ByVal Value As String)
            carrierAddr1 = Value
        End Set
    End Property

    Public Property Address2() As String
        Get
            Return carrierAddr2
        End Get
        Set(ByVal Value As String)
            carrierAddr2 = Value
        End Set
    End Property

    Public Property City() As String
        Get
            Return carrierCity
        End Get
        Set(ByVal Value As String)
            carrierCity = Value
        End Set
    End Property

    Public Property State() As String
        Get
            Return carrierState
        End Get
        Set(ByVal Value As String)
            carrierState = Value
        End Set
    End Property

    Public Property ZipCode() As String
        Get
            Return carrierZip
        End Get
        Set(ByVal Value As String)
            carrierZip = Value
        End Set
    End Property

    Public Property Phone1() As String
        Get
            Return carrierPhone1
        End Get
        Set(ByVal Value As String)
            carrierPhone1 = Value
        End Set
    End Property

    Public Property Phone2() As String
        Get
            Return carrierPhone2
        End Get
        Set(ByVal Value As String)
            carrierPhone2 = Value
        End Set
    End Property

    Public Property SCAC() As String
        Get
            Return carrierSCAC
        End Get
        Set(ByVal Value As String)
            carrierSCAC = Value
        End Set
    End Property

#End Region

#Region "Public Sub/Function"

    'Sub to create carrier address
    Public Sub Create()


        Dim numAffectedRow As Integer
        Dim cmd As SqlCommand = New SqlCommand
        Dim conn As SqlConnection = DataAccessHelper.ConnectDB()
        ' A VB array bound of 8 gives nine slots, 0 to 8, one for each column written; the id is
        ' not among them.
        Dim sqlParameters(8) As SqlParameter

        sqlParameters(0) = New SqlParameter(CARRIERNAME_PARAM, _
                                            SqlDbType.VarChar, CARRIERID_LEN)
        sqlParameters(0).Value = carrierName

        sqlParameters(1) = New SqlParameter(CARRIERADDR1_PARAM, _
                                            SqlDbType.VarChar, CARRIERADDR1_LEN)
        sqlParameters(1).Value = carrierAddr1

        sqlParameters(2) = New SqlParameter(CARRIERADDR2_PARAM, _
                                            SqlDbType.VarChar, CARRIERADDR2_LEN)
        ' Optional fields are stored as NULL instead of an empty string. In VB, Nothing =
        ' String.Empty is True, so a field set to Nothing also becomes DBNull here, while " " is
        ' sent as a space.
        sqlParameters(2).Value = IIf(carrierAddr2 = String.Empty, _
                                    DBNull.Value, carrierAddr2)

        sqlParameters(3) = New SqlParameter(CARRIERCITY_PARAM, _
                                            SqlDbType.VarChar, CARRIERCITY_LEN)
        sqlParameters(3).Value = carrierCity

        sqlParameters(4) = New SqlParameter(CARRIERSTATE_PARAM, _
                                            SqlDbType.VarChar, CARRIERSTATE_LEN)
        sqlParameters(4).Value = carrierState

        sqlParameters(5) = New SqlParameter(CARRIERZIP_PARAM, _
                                            SqlDbType.VarChar, CARRIERZIP_LEN)
        sqlParameters(5).Value = carrierZip

        sqlParameters(6) = New SqlParameter(CARRIERPHONE1_PARAM, _
                                            SqlDbType.VarChar, CARRIERPHONE1_LEN)
        sqlParameters(6).Value = carrierPhone1

        sqlParameters(7) = New SqlParameter(CARRIERPHONE2_PARAM, _
                                            SqlDbType.VarChar, CARRIERPHONE2_LEN)
        sqlParameters(7).Value = IIf(carrierPhone2 = String.Empty, _
                                    DBNull.Value, carrierPhone2)

        sqlParameters(8) = New SqlParameter(CARRIERSCAC_PARAM, _
                                            SqlDbType.VarChar, CARRIERSCAC_LEN)
        sqlParameters(8).Value = carrierSCAC

        ' Binds the statement text and parameters to the command on the open connection; this has
        ' to happen before ExecuteNonQuery.
        DataAccessHelper.PrepareCommand(conn, cmd, _
                                        SQLHelper.SQLCreateCarrierAddress, _
                                        sqlParameters)

        ' The affected-row count is kept only in a local and is not returned, so a statement that
        ' matches no row passes silently.
        Try
            numAffectedRow = cmd.ExecuteNonQuery
        Finally
            ' Clearing detaches the parameters from this command before it is disposed, because a
            ' SqlParameter can belong to only one parameter collection at a time.
            cmd.Parameters.Clear()
            cmd.Dispose()

            ' DisconnectDB takes no argument, so it works on the connection held inside the
            ' helper, not on the local conn.
            DataAccessHelper.DisconnectDB()
        End Try

    End Sub

    'Function to get all carrier addresses
    Public Function GetAll() As DataSet

        ' Returns a fresh DataSet on every call; the caller reads it through the table name
        ' "CarrierAddress" used below.
        Dim ds As DataSet = New DataSet
        Dim da As SqlDataAdapter = New SqlDataAdapter
        Dim cmd As SqlCommand = New SqlCommand
        Dim conn As SqlConnection = DataAccessHelper.ConnectDB()


        DataAccessHelper.PrepareCommand(conn, cmd, _
                                        SQLHelper.SQLGetCarrierAddress)

        da.SelectCommand = cmd

        Try
            ' Fill adds that table to ds, creating its columns from the query's result set; if the
            ' query returns no rows, the table is still created but stays empty.
            da.Fill(ds, "CarrierAddress")
        Finally
            da.Dispose()
            cmd.Dispose()

            DataAccessHelper.DisconnectDB()
        End Try

        ' The adapter and command are already disposed at this point, but the filled DataSet stays
        ' usable because it holds its own copy of the rows.
        Return ds
    End Function

    'Sub to modify carrier address
    Public Sub Modify()


        Dim numAffectedRow As Integer
        Dim cmd As SqlCommand = New SqlCommand
        Dim conn As SqlConnection = DataAccessHelper.ConnectDB()
        ' Ten slots, 0 to 9: the same nine column parameters as Create, followed by the id that
        ' selects the row to update.
        Dim sqlParameters(9) As SqlParameter

        sqlParameters(0) = New SqlParameter(CARRIERNAME_PARAM, _
                                            SqlDbType.VarChar, CARRIERID_LEN)
        sqlParameters(0).Value = carrierName

        sqlParameters(1) = New SqlParameter(CARRIERADDR1_PARAM, _
                                            SqlDbType.VarChar, CARRIERADDR1_LEN)
        sqlParameters(1).Value = carrierAddr1

        sqlParameters(2) = New SqlParameter(CARRIERADDR2_PARAM, _
                                            SqlDbType.VarChar, CARRIERADDR2_LEN)
        sqlParameters(2).Value = IIf(carrierAddr2 = String.Empty, _
                                    DBNull.Value, carrierAddr2)


        sqlParameters(3) = New SqlParameter(CARRIERCITY_PARAM, _
                                            SqlDbType.VarChar, CARRIERCITY_LEN)
        sqlParameters(3).Value = carrierCity

        sqlParameters(4) = New SqlParameter(CARRIERSTATE_PARAM, _
                                            SqlDbType.VarChar, CARRIERSTATE_LEN)
        sqlParameters(4).Value = carrierState

        sqlParameters(5) = New SqlParameter(CARRIERZIP_PARAM, _
                                            SqlDbType.VarChar, CARRIERZIP_LEN)
        sqlParameters(5).Value = carrierZip

        sqlParameters(6) = New SqlParameter(CARRIERPHONE1_PARAM, _
                                            SqlDbType.VarChar, CARRIERPHONE1_LEN)
        sqlParameters(6).Value = carrierPhone1


        sqlParameters(7) = New SqlParameter(CARRIERPHONE2_PARAM, _
                                            SqlDbType.VarChar, CARRIERPHONE2_LEN)
        sqlParameters(7).Value = IIf(carrierPhone2 = String.Empty, _
                                    DBNull.Value, carrierPhone2)

        sqlParameters(8) = New SqlParameter(CARRIERSCAC_PARAM, _
                                            SqlDbType.VarChar, CARRIERSCAC_LEN)
        sqlParameters(8).Value = carrierSCAC

        ' The key is sent as BigInt to match the Long CarrierID. For example, setting CarrierID to
        ' 42 before Modify rewrites the row with id 42.
        sqlParameters(9) = New SqlParameter(CARRIERID_PARAM, _
                                                     SqlDbType.BigInt, CARRIERID_LEN)

        ' Reads through the property, which returns the same carrierAddrId field, so an unset
        ' object sends 0.
        sqlParameters(9).Value = Me.CarrierID


        DataAccessHelper.PrepareCommand(conn, cmd, _
                                        SQLHelper.SQLModifyCarrierAddress, _
                                        sqlParameters)

        Try
            numAffectedRow = cmd.ExecuteNonQuery
        Finally
            cmd.Parameters.Clear()
            cmd.Dispose()

            DataAccessHelper.DisconnectDB()
        End Try

    End Sub

    'Sub to delete carrier address
    Public Sub Delete()

        Dim numAffectedRow As Integer
        Dim cmd As SqlCommand = New SqlCommand
        Dim conn As SqlConnection = DataAccessHelper.ConnectDB()
        ' Delete uses only the id; the name and address fields are ignored, so setting CarrierID
        ' alone is enough.
        Dim sqlParameter As New SqlParameter(CARRIERID_PARAM, _
                                                     SqlDbType.BigInt, CARRIERID_LEN)

        sqlParameter.Value = Me.CarrierID


        DataAccessHelper.PrepareCommand(conn, cmd, _
                                        SQLHelper.SQLDeleteCarrierAddress, _
                                        sqlParameter)

        ' Runs the delete; if no row has that id, ExecuteNonQuery returns 0 and no error is
        ' raised.
        Try
            numAffectedRow = cmd.ExecuteNonQuery
        Finally
            cmd.Parameters.Clear()
            cmd.Dispose()

            ' Delete closes down the same way as Create and Modify, so every public method
            ' releases its connection through the helper, whether or not the statement throws.
            DataAccessHelper.DisconnectDB()
        End Try

    End Sub


#End Region

End Class
End Namespace
