' Defines typed ADO.NET schema objects. Each table class sets its own table name, column names,
' column types and a single-column primary key in its parameterless constructor, and each data set
' class adds fresh instances of those tables. The public name constants are the keys for reading
' and writing row values, so callers can index rows by constant rather than by literal string.
' OrderDataSet gathers drug, patient, order header and order detail tables into one set, while the
' other sets hold one table each. No relations or foreign keys are defined between any of the
' tables.
Imports System.Data
Imports System.Runtime.Serialization

Namespace POFEEntity

    ''' <summary>
    ''' Flat per-detail table. It reuses the column names DetailId, DrugId, Quantity and Status from
    ''' OrderDetailDataTable, and Dispenser and MaxQtyPerBottle from DrugDataTable, so values copied
    ''' by column name line up across these tables.
    ''' </summary>
    Public Class ReadOrderDataTable
        Inherits DataTable
        Public Const DETAILID_FIELD As String = "DetailId"
        Public Const DRUGID_FIELD As String = "DrugId"
        Public Const DISPENSER_FIELD As String = "Dispenser"
        Public Const QUANTITY_FIELD As String = "Quantity"
        ''' <summary>
        ''' The constant's name differs from its value: the column is stored as MaxQtyPerBottle, the
        ''' same name DrugDataTable uses.
        ''' </summary>
        Public Const QUANTITYPERBOTTLE_FIELD As String = "MaxQtyPerBottle"
        Public Const STATUS_FIELD As String = "Status"
        Public Const TABLE_NAME As String = "ReadOrder"

        Public Sub New()
            MyBase.New()
            Me.BuildDataColumns()
        End Sub

        Public Sub New(ByRef info As SerializationInfo, ByRef conext As StreamingContext)
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Columns are added in this order, which fixes their ordinal positions for any code that
        ''' reads rows by index. Each column converts assigned values to its type, and a value that
        ''' cannot be converted throws.
        ''' </summary>
        Private Sub BuildDataColumns()
            TableName = TABLE_NAME

            Columns.Add(DETAILID_FIELD, Type.GetType("System.Int64"))
            Columns.Add(DRUGID_FIELD, Type.GetType("System.Int64"))
            Columns.Add(DISPENSER_FIELD, Type.GetType("System.String"))
            Columns.Add(QUANTITY_FIELD, Type.GetType("System.Single"))
            Columns.Add(QUANTITYPERBOTTLE_FIELD, Type.GetType("System.Single"))
            Columns.Add(STATUS_FIELD, Type.GetType("System.String"))
            ' The key makes DetailId unique and non-null. Adding a second row with the same
            ' DetailId throws ConstraintException, and Rows.Find(42) returns the row whose
            ' DetailId is 42, or Nothing if there is none.
            Dim pk(0) As DataColumn
            pk(0) = Columns(DETAILID_FIELD)
            PrimaryKey = pk
        End Sub
    End Class

    ''' <summary>
    ''' Set holding one ReadOrderDataTable, reachable as Tables("ReadOrder") or Tables(0).
    ''' </summary>
    Public Class ReadOrderDataSet
        Inherits DataSet

        Public Sub New()
            MyBase.New()
            BuildDataTables()
        End Sub

        Public Sub New(ByRef info As SerializationInfo, ByRef conext As StreamingContext)
            MyBase.New()
        End Sub

        Private Sub BuildDataTables()
            Tables.Add(New ReadOrderDataTable)
        End Sub
    End Class

    ''' <summary>
    ''' Patient master table keyed by PatientId. Every column except the key may be left DBNull.
    ''' </summary>
    Public Class PatientDataTable
        Inherits DataTable
        Public Const TABLE_NAME As String = "PatientMaster"
        Public Const PATIENTID_FIELD As String = "PatientId"
        Public Const PATIENTNAME_FIELD As String = "Name"
        Public Const INSURANCEPROVIDER_FIELD As String = "InsuranceProvider"
        Public Const PHYSICIANNAME_FIELD As String = "PhysicianName"

        Public Sub New()
            MyBase.New()
            Me.BuildDataColumns()
        End Sub

        Public Sub New(ByRef info As SerializationInfo, ByRef conext As StreamingContext)
            MyBase.New()
        End Sub
        Private Sub BuildDataColumns()
            TableName = TABLE_NAME
            With Columns
                Columns.Add(PATIENTID_FIELD, Type.GetType("System.Int64"))
                Columns.Add(PATIENTNAME_FIELD, Type.GetType("System.String"))
                Columns.Add(INSURANCEPROVIDER_FIELD, Type.GetType("System.String"))
                Columns.Add(PHYSICIANNAME_FIELD, Type.GetType("System.String"))
                Dim pk(0) As DataColumn
                pk(0) = Columns(PATIENTID_FIELD)
                PrimaryKey = pk
            End With
        End Sub
    End Class

    ''' <summary>
    ''' Set holding one PatientDataTable. The local variable shares the class name but refers only
    ''' to the new instance.
    ''' </summary>
    Public Class PatientDataSet
        Inherits DataSet

        Public Sub New()
            MyBase.New()
            BuildDataTables()
        End Sub

        Public Sub New(ByRef info As SerializationInfo, ByRef conext As StreamingContext)
            MyBase.New()
        End Sub

        Private Sub BuildDataTables()
            Dim PatientDataTable As New PatientDataTable
            Tables.Add(PatientDataTable)
        End Sub
    End Class

    ''' <summary>
    ''' Order header keyed by OrderId. PatientId is a plain Int64 column, and nothing ties it to
    ''' PatientDataTable.
    ''' </summary>
    Public Class OrderMasterDataTable
        Inherits DataTable
        Public Const TABLE_NAME As String = "OrderMaster"
        Public Const ORDERID_FIELD As String = "OrderId"
        Public Const PATIENTID_FIELD As String = "PatientId"
        Public Const ORDERDATE_FIELD As String = "OrderDate"

        Public Sub New()
            MyBase.New()
            Me.BuildDataColumns()
        End Sub

        Public Sub New(ByRef info As SerializationInfo, ByRef conext As StreamingContext)
            MyBase.New()
        End Sub
        Private Sub BuildDataColumns()
            TableName = TABLE_NAME
            With Columns
                Columns.Add(ORDERID_FIELD, Type.GetType("System.Int64"))
                Columns.Add(PATIENTID_FIELD, Type.GetType("System.Int64"))
                Columns.Add(ORDERDATE_FIELD, Type.GetType("System.DateTime"))
                Dim pk(0) As DataColumn
                pk(0) = Columns(ORDERID_FIELD)
                PrimaryKey = pk
            End With
        End Sub
    End Class

    ''' <summary>
    ''' Order line table keyed by DetailId. OrderId and DrugId are Int64 references to the header
    ''' and drug tables, and no constraint checks them.
    ''' </summary>
    Public Class OrderDetailDataTable
        Inherits DataTable
        Public Const TABLE_NAME As String = "OrderDetail"
        Public Const DETAILID_FIELD As String = "DetailId"
        Public Const ORDERID_FIELD As String = "OrderId"
        Public Const DRUGID_FIELD As String = "DrugId"
        Public Const QUANTITY_FIELD As String = "Quantity"
        Public Const STATUS_FIELD As String = "Status"

        Public Sub New()
            MyBase.New()
            Me.BuildDataColumns()
        End Sub

        Public Sub New(ByRef info As System.Runtime.Serialization.SerializationInfo, ByRef conext As System.Runtime.Serialization.StreamingContext)
            MyBase.New()
        End Sub
        Private Sub BuildDataColumns()
            TableName = TABLE_NAME
            With Columns
                Columns.Add(DETAILID_FIELD, Type.GetType("System.Int64"))
                Columns.Add(ORDERID_FIELD, Type.GetType("System.Int64"))
                Columns.Add(DRUGID_FIELD, Type.GetType("System.Int64"))
                ' Single allows fractional quantities, such as 2.5.
                Columns.Add(QUANTITY_FIELD, Type.GetType("System.Single"))
                ' Status is set to "A" when a row is added without a value for it. Any other
                ' string is still accepted, since nothing limits the values.
                Columns.Add(STATUS_FIELD, Type.GetType("System.String")).DefaultValue = "A"
                Dim pk(0) As DataColumn
                pk(0) = Columns(DETAILID_FIELD)
                PrimaryKey = pk
            End With
        End Sub
    End Class

    ''' <summary>
    ''' The only set that holds several tables, so drug, patient, order header and order detail rows
    ''' can be loaded and passed together.
    ''' </summary>
    Public Class OrderDataSet
        Inherits DataSet

        Public Sub New()
            MyBase.New()
            BuildDataTables()
        End Sub

        Public Sub New(ByRef info As SerializationInfo, ByRef conext As StreamingContext)
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Each table here has a distinct TableName. DataSet.Tables.Add throws
        ''' DuplicateNameException when two tables share a name, so any table added here needs its
        ''' own TABLE_NAME.
        ''' </summary>
        Private Sub BuildDataTables()
            Tables.Add(New DrugDataTable)
            Tables.Add(New PatientDataTable)
            Tables.Add(New OrderMasterDataTable)
            Tables.Add(New OrderDetailDataTable)
        End Sub
    End Class


    ''' <summary>
    ''' Drug master table keyed by DrugId. GTIN, NDC and LotNo are strings, so leading zeros in
    ''' those codes are kept, while ExpDate is a DateTime.
    ''' </summary>
    Public Class DrugDataTable
        Inherits DataTable
        Public Const TABLE_NAME As String = "DrugMaster"
        Public Const DRUGID_FIELD As String = "DrugId"
        Public Const DRUGNAME_FIELD As String = "DrugName"
        Public Const CHEMICALNAME_FIELD As String = "ChemicalName"
        Public Const MANUFACTURER_FIELD As String = "Manufacturer"
        Public Const GTIN_FIELD As String = "GTIN"
        Public Const NDC_FIELD As String = "NDC"
        Public Const LOTNUMBER_FIELD As String = "LotNo"
        Public Const EXPIRYDATE_FIELD As String = "ExpDate"
        Public Const DOSAGEFORM_FIELD As String = "DosageForm"
        Public Const INTAKEINSTRUCTION_FIELD As String = "IntakeInstr"
        Public Const DRUGSTRENGTH_FIELD As String = "DrugStrength"
        Public Const MAXQTYPERBOTTLE_FIELD As String = "MaxQtyPerBottle"
        Public Const DISPENSER_FIELD As String = "Dispenser"

        Public Sub New()
            MyBase.New()
            Me.BuildDataColumns()
        End Sub

        Public Sub New(ByRef info As System.Runtime.Serialization.SerializationInfo, ByRef conext As System.Runtime.Serialization.StreamingContext)
            MyBase.New()
        End Sub
        Private Sub BuildDataColumns()
            TableName = TABLE_NAME
            With Columns
                Columns.Add(DRUGID_FIELD, Type.GetType("System.Int64"))
                Columns.Add(DRUGNAME_FIELD, Type.GetType("System.String"))
                Columns.Add(CHEMICALNAME_FIELD, Type.GetType("System.String"))
                Columns.Add(MANUFACTURER_FIELD, Type.GetType("System.String"))
                Columns.Add(GTIN_FIELD, Type.GetType("System.String"))
                Columns.Add(NDC_FIELD, Type.GetType("System.String"))
                Columns.Add(LOTNUMBER_FIELD, Type.GetType("System.String"))
                Columns.Add(EXPIRYDATE_FIELD, Type.GetType("System.DateTime"))
                Columns.Add(DOSAGEFORM_FIELD, Type.GetType("System.String"))
                Columns.Add(INTAKEINSTRUCTION_FIELD, Type.GetType("System.String"))
                Columns.Add(DRUGSTRENGTH_FIELD, Type.GetType("System.String"))
                ' MaxQtyPerBottle is Single, the same type as the same-named column in
                ' ReadOrderDataTable.
                Columns.Add(MAXQTYPERBOTTLE_FIELD, Type.GetType("System.Single"))
                Columns.Add(DISPENSER_FIELD, Type.GetType("System.String"))
                Dim pk(0) As DataColumn
                pk(0) = Columns(DRUGID_FIELD)
                PrimaryKey = pk
            End With
        End Sub
    End Class

    ''' <summary>
    ''' Set holding one DrugDataTable, reachable as Tables("DrugMaster").
    ''' </summary>
    Public Class DrugDataSet
        Inherits DataSet

        Public Sub New()
            MyBase.New()
            BuildDataTables()
        End Sub

        Public Sub New(ByRef info As SerializationInfo, ByRef conext As StreamingContext)
            MyBase.New()
        End Sub

        Private Sub BuildDataTables()
            Dim drugTable As DrugDataTable
            drugTable = New DrugDataTable
            Tables.Add(drugTable)
        End Sub
    End Class


    ' Summary object for physical bottles to be allocated to individual dosages.
    Public Class BottleDataTable
        Inherits DataTable

        Public Const TABLE_NAME As String = "BottleMaster"
        Public Const DETAILID_FIELD As String = "DetailId"
        Public Const BOTTLEID_FIELD As String = "BottleId"
        Public Const QUANTITYINBOTTLE_FIELD As String = "QuantityinBottle"
        ''' <summary>
        ''' The constant keeps its spelling in code, but the stored column name is TotalQuantity.
        ''' </summary>
        Public Const TOTALQUANTIRY_FIELD As String = "TotalQuantity"

        Public Sub New()
            MyBase.New()
            Me.BuildDataColumns()
        End Sub

        Public Sub New(ByRef info As System.Runtime.Serialization.SerializationInfo, ByRef conext As System.Runtime.Serialization.StreamingContext)
            MyBase.New()
        End Sub

        Private Sub BuildDataColumns()
            TableName = TABLE_NAME
            With Columns
                ' BottleId is added before DetailId, so it takes ordinal 0 even though its
                ' constant is declared second.
                Columns.Add(BOTTLEID_FIELD, Type.GetType("System.Int64"))
                Columns.Add(DETAILID_FIELD, Type.GetType("System.Int64"))
                Columns.Add(QUANTITYINBOTTLE_FIELD, Type.GetType("System.Single"))
                Columns.Add(TOTALQUANTIRY_FIELD, Type.GetType("System.Single"))
                ' Because BottleId alone is the key, several rows may share one DetailId, one per
                ' bottle. A repeated BottleId throws ConstraintException.
                Dim pk(0) As DataColumn
                pk(0) = Columns(BOTTLEID_FIELD)
                PrimaryKey = pk
            End With
        End Sub

    End Class
End Namespace
