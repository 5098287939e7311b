' Maps one ship-from address record between in-memory fields and the database, with a property for
' each column and four methods that run SQL text supplied by SQLHelper. Create, Modify and Delete
' read the current field values, bind them as named parameters and execute a non-query. GetAll
' ignores the fields and returns the query's rows in a DataSet. Each method gets its connection
' from DataAccessHelper.ConnectDB and calls DisconnectDB in a Finally block once the command has
' run. Set ShipID before calling Modify or Delete, because both send it as the key.
Option Strict On
Option Explicit On 

Imports System
Imports System.Data
Imports System.Data.SqlClient

Namespace EPCEntity
    Public Class ShipFromAddress
        ''' <summary>
        ''' Stays 0 until ShipID is set. Create never sends it, so after Create it still holds 0
        ''' unless the caller assigns a value.
        ''' </summary>
        Private shpFromId As Long
        Private shpName As String
        Private shpAddr1 As String
        Private shpAddr2 As String
        Private shpCity As String
        Private shpState As String
        Private shpZip As String
        Private shpPhone1 As String
        Private shpPhone2 As String
        Private shpGlobalLocNo As String
        Private shpDandBNo As String
        Private shpManufacturerNo As String

        ''' <summary>
        ''' Named placeholders the SQLHelper text has to use, since SqlClient binds parameters by
        ''' name. Create and Modify share these names, so renaming one means changing that SQL too.
        ''' </summary>
        Private SHPFROMID_PARAM As String = "@shpFromId"
        Private SHPNAME_PARAM As String = "@shpName"
        Private SHPADDR1_PARAM As String = "@shpAddr1"
        Private SHPADDR2_PARAM As String = "@shpAddr2"
        Private SHPCITY_PARAM As String = "@shpCity"
        Private SHPSTATE_PARAM As String = "@shpState"
        Private SHPZIP_PARAM As String = "@shpZip"
        Private SHPPHONE1_PARAM As String = "@shpPhone1"
        Private SHPPHONE2_PARAM As String = "@shpPhone2"
        Private SHPGLOBALLOCNO_PARAM As String = "@shpGlobalLocNo"
        Private SHPDANDBNO_PARAM As String = "@shpDandBNo"
        Private SHPMANUFACTURERNO_PARAM As String = "@shpManufacturerNo"

        ''' <summary>
        ''' Maximum size passed for each VarChar parameter; SqlParameter cuts longer input to this
        ''' size, so a 35-character name reaches the server as its first 30 characters. BigInt is
        ''' fixed-size, so the 0 given for the id sets no limit.
        ''' </summary>
        Private SHPFROMID_LEN As Integer = 0
        Private SHPNAME_LEN As Integer = 30
        Private SHPADDR1_LEN As Integer = 30
        Private SHPADDR2_LEN As Integer = 30
        Private SHPCITY_LEN As Integer = 30
        Private SHPSTATE_LEN As Integer = 30
        Private SHPZIP_LEN As Integer = 10
        Private SHPPHONE1_LEN As Integer = 10
        Private SHPPHONE2_LEN As Integer = 10
        Private SHPGLOBALLOCNO_LEN As Integer = 12
        Private SHPDANDBNO_LEN As Integer = 12
        Private SHPMANUFACTURERNO_LEN As Integer = 20

        ''' <summary>
        ''' Every text field starts as an empty string, so Create and Modify send NULL for Address2,
        ''' Phone2 and DandBNumber unless a caller fills them. The id keeps its default of 0.
        ''' </summary>
        Sub New()
            shpName = String.Empty
            shpAddr1 = String.Empty
            shpAddr2 = String.Empty
            shpCity = String.Empty
            shpState = String.Empty
            shpZip = String.Empty
            shpPhone1 = String.Empty
            shpPhone2 = String.Empty
            shpGlobalLocNo = String.Empty
            shpDandBNo = String.Empty
            shpManufacturerNo = String.Empty
        End Sub

        ''' <summary>
        ''' The key that Modify and Delete send; Create does not read it.
        ''' </summary>
        Public Property ShipID() As Long
            Get
                Return shpFromId
            End Get
            Set(ByVal Value As Long)
                shpFromId = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return shpName
            End Get
            Set(ByVal Value As String)
                shpName = Value
            End Set
        End Property

        Public Property Address1() As String
            Get
                Return shpAddr1
            End Get
            Set(ByVal Value As String)
                shpAddr1 = Value
            End Set
        End Property

        Public Property Address2() As String
            Get
                Return shpAddr2
            End Get
            Set(ByVal Value As String)
                shpAddr2 = Value
            End Set
        End Property

        Public Property City() As String
            Get
                Return shpCity
            End Get
            Set(ByVal Value As String)
                shpCity = Value
            End Set
        End Property

        Public Property State() As String
            Get
                Return shpState
            End Get
            Set(ByVal Value As String)
                shpState = Value
            End Set
        End Property

        Public Property ZipCode() As String
            Get
                Return shpZip
            End Get
            Set(ByVal Value As String)
                shpZip = Value
            End Set
        End Property

        Public Property Phone1() As String
            Get
                Return shpPhone1
            End Get
            Set(ByVal Value As String)
                shpPhone1 = Value
            End Set
        End Property

        Public Property Phone2() As String
            Get
                Return shpPhone2
            End Get
            Set(ByVal Value As String)
                shpPhone2 = Value
            End Set
        End Property

        Public Property GlobalLocNumber() As String
            Get
                Return shpGlobalLocNo
            End Get
            Set(ByVal Value As String)
                shpGlobalLocNo = Value
            End Set
        End Property

        Public Property DandBNumber() As String
            Get
                Return shpDandBNo
            End Get
            Set(ByVal Value As String)
                shpDandBNo = Value
            End Set
        End Property

        Public Property ManufacturerNumber() As String
            Get
                Return shpManufacturerNo
            End Get
            Set(ByVal Value As String)
                shpManufacturerNo = Value
            End Set
        End Property

        ''' <summary>
        ''' Inserts a row from the current fields. The id is not bound, so the SQL text and the
        ''' database decide the key, and this object's ShipID is not updated afterward.
        ''' </summary>
        Public Sub Create()
            Dim affectedRows As Integer
            Dim SQLInsertCmd As SqlCommand

            ' Create insert command
            SQLInsertCmd = New SqlCommand

            ' Connect to database
            Dim dbConnection As SqlConnection = DataAccessHelper.ConnectDB()

            ' Define parameters
            Dim SQLParameters(10) As SqlParameter

            ' Slots 0 to 10 hold the eleven text fields. Only Address2, Phone2 and DandBNumber are
            ' turned into NULL when empty; the rest send an empty string as it is.
            SQLParameters(0) = New SqlParameter(SHPNAME_PARAM, SqlDbType.VarChar, SHPNAME_LEN)
            SQLParameters(0).Value = shpName

            SQLParameters(1) = New SqlParameter(SHPADDR1_PARAM, SqlDbType.VarChar, SHPADDR1_LEN)
            SQLParameters(1).Value = shpAddr1

            SQLParameters(2) = New SqlParameter(SHPADDR2_PARAM, SqlDbType.VarChar, SHPADDR2_LEN)
            ' An empty Address2 becomes NULL rather than an empty string. VB's = treats Nothing as
            ' equal to String.Empty, so a value set to Nothing also becomes DBNull. IIf returns
            ' Object, which Value accepts under Option Strict.
            SQLParameters(2).Value = IIf(shpAddr2 = String.Empty, DBNull.Value, shpAddr2)

            SQLParameters(3) = New SqlParameter(SHPCITY_PARAM, SqlDbType.VarChar, SHPCITY_LEN)
            SQLParameters(3).Value = shpCity

            SQLParameters(4) = New SqlParameter(SHPSTATE_PARAM, SqlDbType.VarChar, SHPSTATE_LEN)
            SQLParameters(4).Value = shpState

            SQLParameters(5) = New SqlParameter(SHPZIP_PARAM, SqlDbType.VarChar, SHPZIP_LEN)
            SQLParameters(5).Value = shpZip

            SQLParameters(6) = New SqlParameter(SHPPHONE1_PARAM, SqlDbType.VarChar, SHPPHONE1_LEN)
            SQLParameters(6).Value = shpPhone1

            SQLParameters(7) = New SqlParameter(SHPPHONE2_PARAM, SqlDbType.VarChar, SHPPHONE2_LEN)
            ' Same empty-to-NULL rule as Address2: a Phone2 of "" is stored as NULL, while
            ' "5551234" is sent as typed.
            SQLParameters(7).Value = IIf(shpPhone2 = String.Empty, DBNull.Value, shpPhone2)

            SQLParameters(8) = New SqlParameter(SHPGLOBALLOCNO_PARAM, SqlDbType.VarChar, SHPGLOBALLOCNO_LEN)
            SQLParameters(8).Value = shpGlobalLocNo

            SQLParameters(9) = New SqlParameter(SHPDANDBNO_PARAM, SqlDbType.VarChar, SHPDANDBNO_LEN)
            ' DandBNumber follows the same rule, so its column gets NULL when no number was given.
            SQLParameters(9).Value = IIf(shpDandBNo = String.Empty, DBNull.Value, shpDandBNo)

            SQLParameters(10) = New SqlParameter(SHPMANUFACTURERNO_PARAM, SqlDbType.VarChar, SHPMANUFACTURERNO_LEN)
            SQLParameters(10).Value = shpManufacturerNo

            ' Prepare command
            DataAccessHelper.PrepareCommand(dbConnection, SQLInsertCmd, SQLHelper.SQLCreateShipFromAddress(), SQLParameters)

            ' Insert record
            Try
                ' If the insert throws, the Finally block still clears and disposes the command
                ' and disconnects before the exception reaches the caller.
                affectedRows = SQLInsertCmd.ExecuteNonQuery()
            Finally
                ' Clearing detaches the parameter objects from this command's collection before it
                ' is disposed.
                SQLInsertCmd.Parameters.Clear()
                SQLInsertCmd.Dispose()

                ' Disconnect from database
                DataAccessHelper.DisconnectDB()
            End Try
        End Sub

        ''' <summary>
        ''' Returns the rows produced by SQLGetShipFromAddress in a DataSet table named
        ''' ShipFromAddress, which is the name callers must look it up by. The object's own fields
        ''' are neither read nor changed.
        ''' </summary>
        Public Function GetAll() As DataSet
            Dim SQLSelectCmd As SqlCommand
            Dim SQLAdapter As SqlDataAdapter

            ' Get records data set
            Dim ShipFromAddressDS As DataSet = New DataSet
            SQLAdapter = New SqlDataAdapter

            ' Create select command
            SQLSelectCmd = New SqlCommand

            ' Connect to database
            Dim dbConnection As SqlConnection = DataAccessHelper.ConnectDB()

            ' Prepare command
            DataAccessHelper.PrepareCommand(dbConnection, SQLSelectCmd, SQLHelper.SQLGetShipFromAddress())
            SQLAdapter.SelectCommand = SQLSelectCmd

            ' Fill data based on SELECT command
            Try
                ' Fill copies the rows into the DataSet, which holds them independently of the
                ' adapter, command and connection released below, so the returned set stays
                ' usable.
                SQLAdapter.Fill(ShipFromAddressDS, "ShipFromAddress")
            Finally
                SQLAdapter.Dispose()
                SQLSelectCmd.Dispose()

                ' Disconnect from database
                DataAccessHelper.DisconnectDB()
            End Try

            Return ShipFromAddressDS
        End Function

        ''' <summary>
        ''' Writes the current fields back using the same parameters and NULL rules as Create, plus
        ''' ShipID as a twelfth parameter. If ShipID was never set, the key sent is 0.
        ''' </summary>
        Public Sub Modify()
            Dim affectedRows As Integer
            Dim SQLUpdateCmd As SqlCommand

            ' Create update command
            SQLUpdateCmd = New SqlCommand

            ' Connect to database
            Dim dbConnection As SqlConnection = DataAccessHelper.ConnectDB()

            ' Define parameters
            Dim SQLParameters(11) As SqlParameter

            SQLParameters(0) = New SqlParameter(SHPNAME_PARAM, SqlDbType.VarChar, SHPNAME_LEN)
            SQLParameters(0).Value = shpName

            SQLParameters(1) = New SqlParameter(SHPADDR1_PARAM, SqlDbType.VarChar, SHPADDR1_LEN)
            SQLParameters(1).Value = shpAddr1

            SQLParameters(2) = New SqlParameter(SHPADDR2_PARAM, SqlDbType.VarChar, SHPADDR2_LEN)
            SQLParameters(2).Value = IIf(shpAddr2 = String.Empty, DBNull.Value, shpAddr2)

            SQLParameters(3) = New SqlParameter(SHPCITY_PARAM, SqlDbType.VarChar, SHPCITY_LEN)
            SQLParameters(3).Value = shpCity

            SQLParameters(4) = New SqlParameter(SHPSTATE_PARAM, SqlDbType.VarChar, SHPSTATE_LEN)
            SQLParameters(4).Value = shpState

            SQLParameters(5) = New SqlParameter(SHPZIP_PARAM, SqlDbType.VarChar, SHPZIP_LEN)
            SQLParameters(5).Value = shpZip

            SQLParameters(6) = New SqlParameter(SHPPHONE1_PARAM, SqlDbType.VarChar, SHPPHONE1_LEN)
            SQLParameters(6).Value = shpPhone1

            SQLParameters(7) = New SqlParameter(SHPPHONE2_PARAM, SqlDbType.VarChar, SHPPHONE2_LEN)
            SQLParameters(7).Value = IIf(shpPhone2 = String.Empty, DBNull.Value, shpPhone2)

            SQLParameters(8) = New SqlParameter(SHPGLOBALLOCNO_PARAM, SqlDbType.VarChar, SHPGLOBALLOCNO_LEN)
            SQLParameters(8).Value = shpGlobalLocNo

            SQLParameters(9) = New SqlParameter(SHPDANDBNO_PARAM, SqlDbType.VarChar, SHPDANDBNO_LEN)
            SQLParameters(9).Value = IIf(shpDandBNo = String.Empty, DBNull.Value, shpDandBNo)

            SQLParameters(10) = New SqlParameter(SHPMANUFACTURERNO_PARAM, SqlDbType.VarChar, SHPMANUFACTURERNO_LEN)
            SQLParameters(10).Value = shpManufacturerNo

            ' The key goes last, at index 11; its fixed-size BigInt type makes the 0 length
            ' irrelevant.
            SQLParameters(11) = New SqlParameter(SHPFROMID_PARAM, SqlDbType.BigInt, SHPFROMID_LEN)
            SQLParameters(11).Value = shpFromId

            ' Prepare command
            DataAccessHelper.PrepareCommand(dbConnection, SQLUpdateCmd, SQLHelper.SQLModifyShipFromAddress(), SQLParameters)

            ' Update record
            Try
                ' Cleanup matches Create, so a failed update still releases the command and
                ' disconnects.
                affectedRows = SQLUpdateCmd.ExecuteNonQuery()
            Finally
                SQLUpdateCmd.Parameters.Clear()
                SQLUpdateCmd.Dispose()

                ' Disconnect from database
                DataAccessHelper.DisconnectDB()
            End Try
        End Sub

        ''' <summary>
        ''' Runs SQLDeleteShipFromAddress with ShipID as its only parameter, so none of the text
        ''' fields affect what is deleted. This PrepareCommand call takes one parameter instead of
        ''' an array.
        ''' </summary>
        Public Sub Delete()
            Dim affectedRows As Integer
            Dim SQLDeleteCmd As SqlCommand

            ' Create delete command
            SQLDeleteCmd = New SqlCommand

            ' Connect to database
            Dim dbConnection As SqlConnection = DataAccessHelper.ConnectDB()

            ' Define parameters
            Dim parameter As SqlParameter

            parameter = New SqlParameter(SHPFROMID_PARAM, SqlDbType.BigInt, SHPFROMID_LEN)
            parameter.Value = shpFromId

            ' Prepare command
            DataAccessHelper.PrepareCommand(dbConnection, SQLDeleteCmd, SQLHelper.SQLDeleteShipFromAddress(), parameter)

            ' Delete record
            Try
                ' A failure here still reaches the Finally block, which clears, disposes and
                ' disconnects as Create does.
                affectedRows = SQLDeleteCmd.ExecuteNonQuery()
            Finally
                SQLDeleteCmd.Parameters.Clear()
                SQLDeleteCmd.Dispose()

                ' Disconnect from database
                DataAccessHelper.DisconnectDB()
            End Try
        End Sub
    End Class
End Namespace
