namespace RenriTia.Tools.WebServiceClient.localhost {
    using System.Xml.Serialization;
    using System;
    using System.Web.Services.Protocols;
    
    
    /// <summary>
    /// The SOAP type name and namespace must match what the service emits, or XmlSerializer cannot
    /// bind response elements to this class and the call fails.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"RFIDWSTag", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class RFIDWSTag {
        
        public string tagSerialNo;

        /// <summary>
        /// Arrives as base64 in the SOAP message; null when the element is absent, so check before
        /// reading Length.
        /// </summary>
        public byte[] tagData;

        public string vendorName;

        public string description;

        public string tagName;

        public string readerId;

        public string filterId;

        /// <summary>
        /// Byte counts as sent by the service; they are not checked against the lengths of
        /// tagSerialNo or tagData here.
        /// </summary>
        public int tagSNSizeInBytes;

        public int tagDataSizeInBytes;

        public string tagDataXml;

        public string EPCTagSN_URN;

        public string eventType;
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"ReadTagDataInputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class ReadTagDataInputParameters {
        
        public int startAddress;
        
        public int readLength;
        
        /// <summary>
        /// An int with no unit stated here; the service decides how it is applied.
        /// </summary>
        public int timeout;
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"ReadTagIDOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class ReadTagIDOutputParameters {
        
        public string commandEcho;
        
        /// <summary>
        /// Set by the service separately from tags; nothing here keeps the two in agreement.
        /// </summary>
        public int numberOfTags;
        
        /// <summary>
        /// Can be null or empty when no tag was read, so check it rather than trusting numberOfTags
        /// alone.
        /// </summary>
        public RFIDWSTag[] tags;
        
        /// <summary>
        /// Every output type carries this status string and errorDescription; check the status
        /// before using any other result field.
        /// </summary>
        public string executeStatus;
        
        public string errorDescription;
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"WriteTagDataOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class WriteTagDataOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"WriteTagDataInputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class WriteTagDataInputParameters {
        
        public int timeout;
        
        public int startAddress;
        
        /// <summary>
        /// Sent alongside writeData; nothing here keeps it equal to writeData.Length.
        /// </summary>
        public int writeLength;
        
        /// <summary>
        /// Words are 16-bit signed, so values above 32767 must be passed as their two's-complement
        /// Int16 equivalents.
        /// </summary>
        public System.Int16[] writeData;
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"WriteTagIDOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class WriteTagIDOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"WriteTagIDInputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class WriteTagIDInputParameters {
        
        public int writeLength;
        
        public System.Int16[] writeData;
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"StartContinuousReadOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class StartContinuousReadOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"StopContinuousReadOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class StopContinuousReadOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"AddALEOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class AddALEOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
        
        public string ALEId;
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"AddALEInputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class AddALEInputParameters {
        
        /// <summary>
        /// Sent to the service when a filter is added; the returned ALEId identifies that filter in
        /// later remove calls.
        /// </summary>
        public int timeInterval;
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"RemoveALEOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class RemoveALEOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"RemoveALEInputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class RemoveALEInputParameters {
        
        /// <summary>
        /// Should hold an ALEId returned by AddALE or listed in ALEList; the field name's casing
        /// differs from AddALEOutputParameters.ALEId and must stay as is to match the SOAP element.
        /// </summary>
        public string ALEID;
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"RemoveAllALEOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class RemoveAllALEOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    /// <summary>
    /// Its SOAP namespace differs from the other types because the enum belongs to a different
    /// assembly; keep that string as it is.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"RFIDReaderStates", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public enum RFIDReaderStates {
        
        /// <summary>
        /// Numeric values are serialized by name, but keep them fixed so any code that casts
        /// integers still maps correctly.
        /// </summary>
        Inaccessible = 0,
        
        Unknown = 1,
        
        Error = 2,
        
        Active = 3,
        
        Inactive = 4,
        
        Disabled = 5,
    }

    [System.Xml.Serialization.SoapTypeAttribute(@"GetALEOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class GetALEOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
        
        /// <summary>
        /// May be null when no filters exist.
        /// </summary>
        public string[] ALEList;
    }
}

internal class SharedTables {

    /// <summary>
    /// Static and unsynchronized; Hashtable allows many readers or one writer, so guard writes made
    /// from other threads.
    /// </summary>
    internal static System.Collections.Hashtable FirstTable;

    internal static System.Collections.Hashtable SecondTable;
}
