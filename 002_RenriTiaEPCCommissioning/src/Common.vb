' Holds application-wide state for a label run and the SSCC settings read from the application
' configuration. Callers set the label item, label count and product fields, reset the label
' counter with InitializeCurrentLabel and advance it with IncrementCurrentLabel. SSCC settings
' live in the ssccInfo hashtable, which the configuration properties load on first use and
' SSCCDetails loads on demand. InitializeSerialReference seeds a running serial from
' configuration, and each CreateSSCC96 call then bumps that serial before encoding it with the
' configured company prefix, filter value and extension digit.
#Region "Imports"

Imports System.Configuration
Imports RenriTia.Core.EPCTagEncoding


#End Region


#Region "Common.vb"


Module Common

#Region "General Constants"

    Public Const SHIPTOADDR_VIEW As Integer = 1
    Public Const SHIPFROMADDR_VIEW As Integer = 2
    Public Const CARRIERADDR_VIEW As Integer = 3
    Public Const PRODUCTCAT_VIEW As Integer = 4
    Public Const LABELMASTER_VIEW As Integer = 5

    'Shipping TYpe
    Public Const SHIPPINGTYPE_PARCEL As String = "Parcel"
    Public Const SHIPPINGTYPE_LTL As String = "LTL"
    Public Const SHIPPINGTYPE_FTL As String = "FTL"

    'UCC code
    Public Const UCC_SSCC18 As String = "SSCC-18"
    Public Const UCC_SGTIN As String = "SGTIN"

    'Unit of Measure
    Public Const UNITOFMEASURE_EACH As String = "Each"
    Public Const UNITOFMEASURE_KIT As String = "Kit"
    Public Const UNITOFMEASURE_INNERPACK As String = "InnerPack"
    Public Const UNITOFMEASURE_CASE As String = "Case"
    Public Const UNITOFMEASURE_PALLET As String = "Pallet"

    'Report Index number
    Public Const RPT_SYSLOGBYDATE As Integer = 1
    Public Const RPT_ORDERSPROCESSED As Integer = 2
    Public Const RPT_ASN As Integer = 3
#End Region

#Region "General Variables"
    ''' <summary>
    ''' These module-level fields back the public properties, so every form in the process shares
    ''' one label run state until it is overwritten.
    ''' </summary>
    Private labelItm As LabelItem
    Private noOfLabels As Integer
    Private currentLabelNo As Integer
    Private productDesc As String
    Private productNm As String
    Private readerId As String
    ''' <summary>
    ''' Running serial kept as text; only InitializeSerialReference and
    ''' IncreamentCurrentSerialReference write it, and CurrentSerialReference exposes it read-only.
    ''' </summary>
    Private currentSerialRef As String
#End Region

#Region "General Properties"
    Public Property LabelItem() As LabelItem
        Get
            Return labelItm
        End Get
        Set(ByVal Value As LabelItem)
            labelItm = Value
        End Set
    End Property
    Public Property NumberOfLabels() As Integer
        Get
            Return noOfLabels
        End Get
        Set(ByVal Value As Integer)
            noOfLabels = Value
        End Set
    End Property

    Public Property CurrentLabelNumber() As Integer
        Get
            Return currentLabelNo
        End Get
        Set(ByVal Value As Integer)
            currentLabelNo = Value
        End Set
    End Property

    Public Property ProductDescription() As String
        Get
            Return productDesc
        End Get
        Set(ByVal Value As String)
            productDesc = Value
        End Set
    End Property

    Public Property RFIDReaderID() As String
        Get
            Return readerId
        End Get
        Set(ByVal Value As String)
            readerId = Value
        End Set
    End Property


    Public Property ProductName() As String
        Get
            Return productNm
        End Get
        Set(ByVal Value As String)
            productNm = Value
        End Set
    End Property


#End Region

#Region "General Methods"

    Public Sub IncrementCurrentLabel()
        currentLabelNo = currentLabelNo + 1
    End Sub

    Public Sub InitializeCurrentLabel()
        currentLabelNo = 0
    End Sub

    Public Sub InitializeSerialReference()
        ' Copies the configured start value; call this before the first CreateSSCC96 so the
        ' sequence continues from the configured serial.
        currentSerialRef = Common.SerialReference
    End Sub

    Public Sub IncreamentCurrentSerialReference()
        ' Parses the text as Int64, adds 1 and stores the result back as text, so "000123" becomes
        ' "124" with its leading zeros dropped, and non-numeric text throws FormatException.
        currentSerialRef = Convert.ToInt64(currentSerialRef) + 1
    End Sub

    Public Function CreateSSCC96() As Byte()
        Dim sscc As Byte()
        Dim companyPrefix As String
        Dim filterValue As Byte
        Dim serialRef As String
        Dim extensionDig As Integer

        ' Re-reads the SSCC section on every call, so prefix, filter and extension digit follow
        ' the current configuration, while the serial comes from the running counter.
        SSCCDetails()
        companyPrefix = Common.CompanyPrefix
        ' The increment comes before the read, so with a configured SerialRef of 1000 the first
        ' SSCC encodes 1001 and the configured value itself is never encoded.
        Common.IncreamentCurrentSerialReference()

        serialRef = currentSerialRef
        extensionDig = Common.ExtensionDigit
        filterValue = Common.FilterValue

        sscc = RenriTia.Core.EPCTagEncoding.EPCEncoding.EncodeSCCtoSSCC96(filterValue, extensionDig, companyPrefix, serialRef)

        Return sscc
    End Function

    Public Function DecodeSSCC(ByVal sscc96 As Byte()) As String
        Dim ssccValue As String = String.Empty
        Dim ua As Byte

        Return ssccValue
    End Function

#End Region

#Region "Hashtables"

    ''' <summary>
    ''' Cached SSCC configuration section; it stays Nothing until SSCCDetails or one of the SSCC
    ''' properties loads it.
    ''' </summary>
    Dim ssccInfo As Hashtable

#End Region

#Region "General Properties - Configuration Settings"

    Public ReadOnly Property CurrentSerialReference() As String
        Get
            Return currentSerialRef
        End Get
    End Property

    Public ReadOnly Property ApplicationName() As String
        Get
            Dim section As String
            Dim params As Hashtable

            section = "ApplicationSection/ApplicationValues"
            ' The section object is treated as a Hashtable keyed by setting name, and "AppName" is
            ' read from it.
            params = ConfigurationSettings.GetConfig(section)

            Return params("AppName")

        End Get
    End Property

    Public ReadOnly Property DBUser() As String
        Get
            ' A key absent from appSettings yields Nothing rather than an exception.
            Return ConfigurationSettings.AppSettings("DBUser")
        End Get
    End Property


    Public ReadOnly Property DBPassword() As String
        Get
            Return ConfigurationSettings.AppSettings("DBPasswd")
        End Get
    End Property

    Public Sub SSCCDetails()
        Dim section As String
        section = "ApplicationSection/SSCC"
        ssccInfo = ConfigurationSettings.GetConfig(section)
    End Sub

    Public ReadOnly Property CompanyPrefix() As String
        Get
            If ssccInfo Is Nothing Then
                SSCCDetails()
            End If

            ' All four SSCC properties share this check, so whichever one is read first loads the
            ' section for the others.
            Return CType(ssccInfo("CompanyPrefix"), String)
        End Get
    End Property
    Public ReadOnly Property FilterValue() As Byte
        Get
            If ssccInfo Is Nothing Then
                SSCCDetails()
            End If
            ' The configured text is converted with CType, so a value outside 0 to 255 throws
            ' OverflowException.
            Return CType(ssccInfo("FilterValue"), Byte)
        End Get
    End Property

    Public ReadOnly Property SerialReference() As String
        Get
            If ssccInfo Is Nothing Then
                SSCCDetails()
            End If
            Return CType(ssccInfo("SerialRef"), String)
        End Get
    End Property

    Public ReadOnly Property ExtensionDigit() As Integer
        Get
            If ssccInfo Is Nothing Then
                SSCCDetails()
            End If
            Return CType(ssccInfo("ExtensionDigit"), Integer)
        End Get
    End Property

#End Region


End Module

#End Region
