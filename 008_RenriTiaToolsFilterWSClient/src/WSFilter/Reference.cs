/*
 * Client proxy for a SOAP filter web service, plus the classes that carry its request and reply
 * data. Each remote operation has three forms. The synchronous method calls Invoke with the
 * operation name and an argument array, and casts element 0 of the returned array. BeginX starts
 * the same call without blocking. EndX takes the IAsyncResult that the matching BeginX returned
 * and unpacks the reply in the same way. The four data classes have only public fields, and the
 * serializer writes them under the SOAP type names and namespaces in their attributes. All calls
 * go to the address held in Url.
 */
namespace RenriTia.Tools.FilterWSClient.WSFilter {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System;
    using System.Web.Services.Protocols;
    using System.ComponentModel;
    
    
    /// <summary>
    /// SoapInclude registers RFIDWSTag with the serializer so that the RFIDWSTag elements inside
    /// TagOutParameters.tags can be read and written in encoded SOAP, even though no method
    /// signature names that type.
    /// </summary>
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(RFIDWSTag))]
    [System.Web.Services.WebServiceBindingAttribute(Name="RFIDFilterServiceBinding", Namespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService/RFIDFilterS" +
        "ervice%2C%20Version%3D1.0.1992.29665%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class RFIDFilterServiceService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <summary>
        /// Sets the default endpoint to port 7500 on the local machine. Set Url on the instance
        /// before the first call to reach a service somewhere else.
        /// </summary>
        public RFIDFilterServiceService() {
            this.Url = "http://localhost:7500/RFIDFilterService";
        }
        
        /// <summary>
        /// The action string and the request and response namespaces in this attribute go into each
        /// SOAP message. Any edit to them changes what the service receives. Because this class
        /// declares a public Dispose(), a call made through a variable of this type sends a remote
        /// Dispose request and does not run the inherited component Dispose.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService#Dispose", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService")]
        public void Dispose() {
            // An empty argument array means the SOAP request carries no parameters.
            this.Invoke("Dispose", new object[0]);
        }
        
        /// <summary>
        /// Returns at once. The callback runs when the reply arrives, and asyncState is passed
        /// through unchanged so the caller can tell calls apart.
        /// </summary>
        public System.IAsyncResult BeginDispose(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("Dispose", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Completes an asynchronous Dispose. Any SOAP fault or transport error from that call is
        /// raised here, not in BeginDispose.
        /// </summary>
        public void EndDispose(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// Sends filterID as the one RPC parameter. IsNullable=true means a null ID is written as a
        /// nil element instead of being left out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:rfidsdk.example/rfidfilterservice#GetAttachedReaders", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string[] GetAttachedReaders([System.Xml.Serialization.SoapElementAttribute(IsNullable=true)] string filterID) {
            object[] results = this.Invoke("GetAttachedReaders", new object[] {
                        filterID});
            // Element 0 holds the decoded return value. A null reply stays null through this cast,
            // so callers must check for null before reading Length.
            return ((string[])(results[0]));
        }
        
        public System.IAsyncResult BeginGetAttachedReaders(string filterID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAttachedReaders", new object[] {
                        filterID}, callback, asyncState);
        }
        
        /// <summary>
        /// Must receive the IAsyncResult from BeginGetAttachedReaders. A result from a different
        /// operation would be decoded against the wrong reply shape.
        /// </summary>
        public string[] EndGetAttachedReaders(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string[])(results[0]));
        }
        
        /// <summary>
        /// Returns one GetFilterInfoOutputParameter object built from the reply's encoded "return"
        /// element.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:rfidsdk.example/rfidfilterservice#GetFilterInfo", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public GetFilterInfoOutputParameter GetFilterInfo([System.Xml.Serialization.SoapElementAttribute(IsNullable=true)] string filterID) {
            object[] results = this.Invoke("GetFilterInfo", new object[] {
                        filterID});
            return ((GetFilterInfoOutputParameter)(results[0]));
        }
        
        public System.IAsyncResult BeginGetFilterInfo(string filterID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetFilterInfo", new object[] {
                        filterID}, callback, asyncState);
        }
        
        public GetFilterInfoOutputParameter EndGetFilterInfo(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((GetFilterInfoOutputParameter)(results[0]));
        }
        
        /// <summary>
        /// The result is unboxed to bool. If the reply has no value, element 0 is null and the
        /// unboxing throws.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:rfidsdk.example/rfidfilterservice#GetFilterStatus", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public bool GetFilterStatus([System.Xml.Serialization.SoapElementAttribute(IsNullable=true)] string filterID) {
            object[] results = this.Invoke("GetFilterStatus", new object[] {
                        filterID});
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginGetFilterStatus(string filterID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetFilterStatus", new object[] {
                        filterID}, callback, asyncState);
        }
        
        public bool EndGetFilterStatus(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Takes the client ID of an open session, the value StartFilter returned, together with
        /// the polling parameters. Both are sent as RPC parameters in that order.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:rfidsdk.example/rfidfilterservice#PollTagData", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public TagOutParameters PollTagData([System.Xml.Serialization.SoapElementAttribute(IsNullable=true)] string clientID, [System.Xml.Serialization.SoapElementAttribute(IsNullable=true)] PollTagDataInputParameters pollTagDataInputParameters) {
            object[] results = this.Invoke("PollTagData", new object[] {
                        clientID,
                        pollTagDataInputParameters});
            // The tags come back inside the TagOutParameters object, which the SoapInclude on the
            // class lets the serializer decode.
            return ((TagOutParameters)(results[0]));
        }
        
        public System.IAsyncResult BeginPollTagData(string clientID, PollTagDataInputParameters pollTagDataInputParameters, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PollTagData", new object[] {
                        clientID,
                        pollTagDataInputParameters}, callback, asyncState);
        }
        
        public TagOutParameters EndPollTagData(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((TagOutParameters)(results[0]));
        }
        
        /// <summary>
        /// Takes a client ID, not a filter ID, so it acts on one session that StartFilter opened.
        /// The reply is a plain string.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:rfidsdk.example/rfidfilterservice#StopFilter", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string StopFilter([System.Xml.Serialization.SoapElementAttribute(IsNullable=true)] string clientID) {
            object[] results = this.Invoke("StopFilter", new object[] {
                        clientID});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginStopFilter(string clientID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("StopFilter", new object[] {
                        clientID}, callback, asyncState);
        }
        
        public string EndStopFilter(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes a filter ID and returns a string. The main form uses that string as the new
        /// session's client ID, and treats null or empty as no session being opened.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:rfidsdk.example/rfidfilterservice#StartFilter", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string StartFilter([System.Xml.Serialization.SoapElementAttribute(IsNullable=true)] string filterID) {
            object[] results = this.Invoke("StartFilter", new object[] {
                        filterID});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginStartFilter(string filterID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("StartFilter", new object[] {
                        filterID}, callback, asyncState);
        }
        
        public string EndStartFilter(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes no parameters. The reply is an array of filter ID strings, or null.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:rfidsdk.example/rfidfilterservice#GetFilters", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string[] GetFilters() {
            object[] results = this.Invoke("GetFilters", new object[0]);
            return ((string[])(results[0]));
        }
        
        public System.IAsyncResult BeginGetFilters(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetFilters", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// Must be passed the IAsyncResult from BeginGetFilters. Faults from the call are raised
        /// here.
        /// </summary>
        public string[] EndGetFilters(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string[])(results[0]));
        }
        
        /// <summary>
        /// Returns the reply string as is, without parsing it.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:rfidsdk.example/rfidfilterservice#GetVersion", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string GetVersion() {
            object[] results = this.Invoke("GetVersion", new object[0]);
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginGetVersion(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetVersion", new object[0], callback, asyncState);
        }
        
        public string EndGetVersion(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Like Dispose, this declaration hides an inherited member of the same name. A call
        /// through this type asks the remote service instead of running local lifetime handling.
        /// The reply comes back as an untyped object.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService#InitializeLifetimeService", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDFilterService." +
            "RFIDFilterService/RFIDFilterService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public object InitializeLifetimeService() {
            object[] results = this.Invoke("InitializeLifetimeService", new object[0]);
            return ((object)(results[0]));
        }
        
        public System.IAsyncResult BeginInitializeLifetimeService(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("InitializeLifetimeService", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// The cast to object only unpacks element 0 of the reply array.
        /// </summary>
        public object EndInitializeLifetimeService(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((object)(results[0]));
        }
    }
    
    /// <summary>
    /// Reply type of GetFilterInfo. SoapType fixes the encoded type name and namespace, which must
    /// match the service's reply for deserialization to succeed.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("GetFilterInfoOutputParameter", "http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/KTIRFID%2C%" +
        "20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class GetFilterInfoOutputParameter {
        
        /// <summary>
        /// Each public field is read or written as an element named after the field. Renaming a
        /// field breaks the mapping to the service's data.
        /// </summary>
        public string filterId;
        
        public string filterCategory;
        
        public string filterName;
        
        public string filterDescription;
        
        /// <summary>
        /// Reader IDs listed in the filter info reply. Nothing in the class ties them to the result
        /// of GetAttachedReaders.
        /// </summary>
        public string[] readerIds;
    }
    
    /// <summary>
    /// One tag record carried in TagOutParameters.tags. It is deserialized only through that array,
    /// which is why the proxy class carries SoapInclude for it.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("RFIDWSTag", "http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/KTIRFID%2C%2" +
        "0Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class RFIDWSTag {
        
        public string tagSerialNo;
        
        /// <summary>
        /// IsNullable=true makes a null array travel as a nil element, so it is not confused with
        /// an empty array.
        /// </summary>
        [System.Xml.Serialization.SoapElementAttribute(IsNullable=true)]
        public byte[] tagData;
        
        public string vendorName;
        
        public string description;
        
        public string tagName;
        
        public string readerId;
        
        public string filterId;
        
        /// <summary>
        /// Plain int fields travel as their values. Nothing here checks them against the actual
        /// lengths of tagSerialNo or tagData.
        /// </summary>
        public int tagSNSizeInBytes;
        
        public int tagDataSizeInBytes;
        
        public string tagDataXml;
        
        /// <summary>
        /// Field name used as it stands, since the serializer maps by name.
        /// </summary>
        public string EPCTagSN_URN;
        
        public string eventType;
    }
    
    /// <summary>
    /// Reply type of PollTagData. It holds a count, status values and the tag array.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("TagOutParameters", "http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/KTIRFID%2C%2" +
        "0Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class TagOutParameters {
        
        public string commandEcho;
        
        /// <summary>
        /// Nothing checks this count against tags.Length, so a consumer should iterate the array
        /// itself.
        /// </summary>
        public int numberOfTags;
        
        /// <summary>
        /// Byte and bool fields cannot be null, so they read as 0 or false when the reply carries
        /// no value for them.
        /// </summary>
        public byte statusByte;
        
        [System.Xml.Serialization.SoapElementAttribute(IsNullable=true)]
        public byte[] serialNo;
        
        /// <summary>
        /// Can be nil in the reply, so consumers must check for null before enumerating.
        /// </summary>
        [System.Xml.Serialization.SoapElementAttribute(IsNullable=true)]
        public RFIDWSTag[] tags;
        
        public string executeStatus;
        
        public bool isAckPacket;
        
        public string ALEId;
        
        /// <summary>
        /// Array field sent as a nil element when null, like tags.
        /// </summary>
        [System.Xml.Serialization.SoapElementAttribute(IsNullable=true)]
        public string[] ALEIds;
        
        public string errorDescription;
    }
    
    /// <summary>
    /// Request argument of PollTagData. Both int fields are sent as given, with no check on range
    /// or sign.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("PollTagDataInputParameters", "http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/KTIRFID%" +
        "2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class PollTagDataInputParameters {
        
        public int noOfTag;
        
        public int timeOut;
    }
}
