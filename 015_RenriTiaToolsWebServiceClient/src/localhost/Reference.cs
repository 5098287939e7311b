/*
 * Client proxy for an RFID reader SOAP service. RFIDReaderServiceService derives from
 * SoapHttpClientProtocol and turns each public method call into an RPC-encoded SOAP request sent
 * to the address in Url, then returns the deserialized reply. Each remote operation appears three
 * times: a blocking method that calls Invoke, a Begin method that starts the same request through
 * BeginInvoke, and an End method that takes the IAsyncResult and unwraps the reply from EndInvoke.
 * The plain classes and the enum after the proxy carry arguments and results, and the serializer
 * maps their public fields to SOAP elements by name. RegisterClient takes a reader id and returns
 * a string, while DeRegisterClient and PollTagData take a connID string; the proxy keeps no state
 * linking them, so the caller must hold that string between calls. The other reader operations
 * each take a reader id directly.
 */
namespace RenriTia.Tools.WebServiceClient.localhost {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    /// <summary>
    /// DebuggerStepThrough makes the debugger step over these wrappers into the caller's code.
    /// DesignerCategory("code") keeps design tools from opening the class in a visual designer. The
    /// binding attribute names the binding whose operations the methods below implement.
    /// SoapInclude registers RFIDWSTag with the SOAP serializer so that it can be written and read
    /// as array items and nested members, such as the tags fields of the result classes.
    /// </summary>
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="RFIDReaderServiceBinding", Namespace="http://service.example/rfidreaderservice")]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(RFIDWSTag))]
    public class RFIDReaderServiceService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Url starts at a fixed endpoint on the local machine. To reach another host, set Url
        /// after construction and before the first call, because Invoke and BeginInvoke read it
        /// only when they send.
        /// </summary>
        public RFIDReaderServiceService() {
            this.Url = "http://localhost:7500/RFIDReaderService";
        }
        
        /// <summary>
        /// Each SoapRpcMethod attribute supplies the SOAPAction header value and the request and
        /// response wrapper namespaces. The service dispatches on these, so they must match its
        /// contract character for character. With RPC style and the default encoded use, each
        /// parameter travels as a child element named after the C# parameter, so renaming connID
        /// changes the message on the wire.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#DeRegisterClient", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public bool DeRegisterClient(string connID) {
            // Invoke looks up this method's metadata by the string name, so the string must equal
            // the C# method name. It serializes the array in parameter order, posts the request
            // synchronously, and returns an array that holds the return value at index 0 followed
            // by any out values. A SOAP fault from the service surfaces as a SoapException, not as
            // a false result.
            object[] results = this.Invoke("DeRegisterClient", new object[] {
                        connID});
            // The reply's return element is read as an encoded boolean, so this unboxing gives the
            // service's answer as a bool.
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Starts the same DeRegisterClient request without blocking the caller. callback runs once
        /// the reply arrives, and asyncState is carried through unchanged so the callback can
        /// recover its context. The returned IAsyncResult must later be passed to
        /// EndDeRegisterClient to obtain the value.
        /// </summary>
        public System.IAsyncResult BeginDeRegisterClient(string connID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeRegisterClient", new object[] {
                        connID}, callback, asyncState);
        }
        
        /// <summary>
        /// EndInvoke waits until the request begun by BeginDeRegisterClient completes, then yields
        /// the same result array Invoke would. A fault or transport error from that request is
        /// thrown here, not from the Begin method.
        /// </summary>
        public bool EndDeRegisterClient(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// RegisterClient sends one reader id and returns the service's string reply. The proxy
        /// does not keep that string, so a caller that later calls DeRegisterClient or PollTagData
        /// with a connID has to hold it itself.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#RegisterClient", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string RegisterClient(string readerID) {
            // The single-element array follows the method's one-parameter signature; a different
            // count or order would not line up with the parameters Invoke serializes.
            object[] results = this.Invoke("RegisterClient", new object[] {
                        readerID});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Async form of RegisterClient; the result comes from EndRegisterClient with the
        /// IAsyncResult returned here.
        /// </summary>
        public System.IAsyncResult BeginRegisterClient(string readerID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RegisterClient", new object[] {
                        readerID}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the call begun by BeginRegisterClient and returns its string, or throws what
        /// that request failed with.
        /// </summary>
        public string EndRegisterClient(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// PollTagData sends two arguments. connID is the string caller code supplies, and
        /// inputParam is written as an encoded struct with its noOfTag and timeOut fields.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#PollTagData", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public RFIDWSTag[] PollTagData(string connID, PollTagDataInputParameters inputParam) {
            // Arguments go in declaration order, connID first and then inputParam, to match the
            // method's parameter list.
            object[] results = this.Invoke("PollTagData", new object[] {
                        connID,
                        inputParam});
            // The reply is an encoded SOAP array of RFIDWSTag that the serializer rebuilds into a
            // new array. The SoapInclude on the class is what lets the serializer map its items.
            return ((RFIDWSTag[])(results[0]));
        }
        
        /// <summary>
        /// Async form of PollTagData; both arguments are captured when the call starts, and the tag
        /// array comes back from EndPollTagData.
        /// </summary>
        public System.IAsyncResult BeginPollTagData(string connID, PollTagDataInputParameters inputParam, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("PollTagData", new object[] {
                        connID,
                        inputParam}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the tag array of the request begun by BeginPollTagData, or throws that request's
        /// fault.
        /// </summary>
        public RFIDWSTag[] EndPollTagData(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RFIDWSTag[])(results[0]));
        }
        
        /// <summary>
        /// GetALEListeners sends one reader id. The reply carries status strings plus an ALEList
        /// string array in a GetALEOutputParameters object.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#GetALEListeners", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public GetALEOutputParameters GetALEListeners(string readerId) {
            object[] results = this.Invoke("GetALEListeners", new object[] {
                        readerId});
            return ((GetALEOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// Async form of GetALEListeners, finished by EndGetALEListeners.
        /// </summary>
        public System.IAsyncResult BeginGetALEListeners(string readerId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetALEListeners", new object[] {
                        readerId}, callback, asyncState);
        }
        
        public GetALEOutputParameters EndGetALEListeners(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((GetALEOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// RemoveAllALEListener sends only the reader id, with no listener id, and returns status
        /// strings in RemoveAllALEOutputParameters.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#RemoveAllALEListener", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public RemoveAllALEOutputParameters RemoveAllALEListener(string readerId) {
            object[] results = this.Invoke("RemoveAllALEListener", new object[] {
                        readerId});
            return ((RemoveAllALEOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// Async form of RemoveAllALEListener; pass the IAsyncResult it returns to
        /// EndRemoveAllALEListener.
        /// </summary>
        public System.IAsyncResult BeginRemoveAllALEListener(string readerId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RemoveAllALEListener", new object[] {
                        readerId}, callback, asyncState);
        }
        
        public RemoveAllALEOutputParameters EndRemoveAllALEListener(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RemoveAllALEOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// RemoveALEListener sends the reader id plus a RemoveALEInputParameters whose ALEID field
        /// names the listener. The proxy does not check that the id came from AddALEListener or
        /// GetALEListeners.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#RemoveALEListener", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public RemoveALEOutputParameters RemoveALEListener(string readerId, RemoveALEInputParameters inputParam) {
            // readerId goes first and inputParam second, matching the parameter order of the
            // method.
            object[] results = this.Invoke("RemoveALEListener", new object[] {
                        readerId,
                        inputParam});
            return ((RemoveALEOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// Async form of RemoveALEListener, finished by EndRemoveALEListener.
        /// </summary>
        public System.IAsyncResult BeginRemoveALEListener(string readerId, RemoveALEInputParameters inputParam, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("RemoveALEListener", new object[] {
                        readerId,
                        inputParam}, callback, asyncState);
        }
        
        public RemoveALEOutputParameters EndRemoveALEListener(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RemoveALEOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// AddALEListener sends the reader id and an AddALEInputParameters carrying timeInterval.
        /// The reply's ALEId field holds the identifier that RemoveALEListener expects in the
        /// differently cased ALEID field, so caller code copies it across by hand.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#AddALEListener", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public AddALEOutputParameters AddALEListener(string readerId, AddALEInputParameters inputParam) {
            object[] results = this.Invoke("AddALEListener", new object[] {
                        readerId,
                        inputParam});
            return ((AddALEOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// Async form of AddALEListener; EndAddALEListener returns the output parameters, including
        /// ALEId.
        /// </summary>
        public System.IAsyncResult BeginAddALEListener(string readerId, AddALEInputParameters inputParam, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddALEListener", new object[] {
                        readerId,
                        inputParam}, callback, asyncState);
        }
        
        public AddALEOutputParameters EndAddALEListener(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((AddALEOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// StopContinuousRead and StartContinuousRead below each send only a reader id and return
        /// the common commandEcho, executeStatus and errorDescription strings. The proxy does not
        /// read those strings, so callers must inspect executeStatus themselves.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#StopContinuousRead", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public StopContinuousReadOutputParameters StopContinuousRead(string readerId) {
            object[] results = this.Invoke("StopContinuousRead", new object[] {
                        readerId});
            return ((StopContinuousReadOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// Async form of StopContinuousRead, finished by EndStopContinuousRead.
        /// </summary>
        public System.IAsyncResult BeginStopContinuousRead(string readerId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("StopContinuousRead", new object[] {
                        readerId}, callback, asyncState);
        }
        
        public StopContinuousReadOutputParameters EndStopContinuousRead(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((StopContinuousReadOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// StartContinuousRead has the same shape as StopContinuousRead, but its own SOAPAction and
        /// a result type with a distinct encoded name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#StartContinuousRead", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public StartContinuousReadOutputParameters StartContinuousRead(string readerId) {
            object[] results = this.Invoke("StartContinuousRead", new object[] {
                        readerId});
            return ((StartContinuousReadOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// Async form of StartContinuousRead, finished by EndStartContinuousRead.
        /// </summary>
        public System.IAsyncResult BeginStartContinuousRead(string readerId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("StartContinuousRead", new object[] {
                        readerId}, callback, asyncState);
        }
        
        public StartContinuousReadOutputParameters EndStartContinuousRead(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((StartContinuousReadOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// WriteTagID sends the reader id and a WriteTagIDInputParameters holding writeLength and
        /// the writeData Int16 array. A status reply comes back in WriteTagIDOutputParameters.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#WriteTagID", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public WriteTagIDOutputParameters WriteTagID(string readerId, WriteTagIDInputParameters inputParam) {
            object[] results = this.Invoke("WriteTagID", new object[] {
                        readerId,
                        inputParam});
            return ((WriteTagIDOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// Async form of WriteTagID; the input object is serialized when the request is built.
        /// </summary>
        public System.IAsyncResult BeginWriteTagID(string readerId, WriteTagIDInputParameters inputParam, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("WriteTagID", new object[] {
                        readerId,
                        inputParam}, callback, asyncState);
        }
        
        public WriteTagIDOutputParameters EndWriteTagID(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((WriteTagIDOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// WriteTagData sends the reader id plus start address, length, timeout and Int16 data in
        /// WriteTagDataInputParameters, and returns status strings only.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#WriteTagData", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public WriteTagDataOutputParameters WriteTagData(string readerId, WriteTagDataInputParameters inputParam) {
            object[] results = this.Invoke("WriteTagData", new object[] {
                        readerId,
                        inputParam});
            return ((WriteTagDataOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// Async form of WriteTagData, finished by EndWriteTagData.
        /// </summary>
        public System.IAsyncResult BeginWriteTagData(string readerId, WriteTagDataInputParameters inputParam, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("WriteTagData", new object[] {
                        readerId,
                        inputParam}, callback, asyncState);
        }
        
        public WriteTagDataOutputParameters EndWriteTagData(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((WriteTagDataOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// ReadTagID needs only the reader id. The reply carries a tag count and an RFIDWSTag array
        /// in ReadTagIDOutputParameters.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#ReadTagID", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public ReadTagIDOutputParameters ReadTagID(string readerId) {
            object[] results = this.Invoke("ReadTagID", new object[] {
                        readerId});
            return ((ReadTagIDOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// Async form of ReadTagID, finished by EndReadTagID.
        /// </summary>
        public System.IAsyncResult BeginReadTagID(string readerId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ReadTagID", new object[] {
                        readerId}, callback, asyncState);
        }
        
        public ReadTagIDOutputParameters EndReadTagID(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReadTagIDOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// ReadTagData sends the reader id and a ReadTagDataInputParameters. On the wire that
        /// argument is named tagInputParam rather than inputParam as in the other operations,
        /// because RPC parameter elements take the C# parameter name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#ReadTagData", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public ReadTagDataOutputParameters ReadTagData(string readerId, ReadTagDataInputParameters tagInputParam) {
            // The array order, readerId then tagInputParam, must follow the parameter order.
            object[] results = this.Invoke("ReadTagData", new object[] {
                        readerId,
                        tagInputParam});
            return ((ReadTagDataOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// Async form of ReadTagData, finished by EndReadTagData.
        /// </summary>
        public System.IAsyncResult BeginReadTagData(string readerId, ReadTagDataInputParameters tagInputParam, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ReadTagData", new object[] {
                        readerId,
                        tagInputParam}, callback, asyncState);
        }
        
        public ReadTagDataOutputParameters EndReadTagData(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ReadTagDataOutputParameters)(results[0]));
        }
        
        /// <summary>
        /// GetModelName, GetVendorName and GetReaderInfo below each send a reader id and return a
        /// single string. The proxy does not parse those strings.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#GetModelName", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string GetModelName(string readerId) {
            object[] results = this.Invoke("GetModelName", new object[] {
                        readerId});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Async form of GetModelName, finished by EndGetModelName.
        /// </summary>
        public System.IAsyncResult BeginGetModelName(string readerId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetModelName", new object[] {
                        readerId}, callback, asyncState);
        }
        
        public string EndGetModelName(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends the reader id and returns the vendor string exactly as the service sends it.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#GetVendorName", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string GetVendorName(string readerId) {
            object[] results = this.Invoke("GetVendorName", new object[] {
                        readerId});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Async form of GetVendorName, finished by EndGetVendorName.
        /// </summary>
        public System.IAsyncResult BeginGetVendorName(string readerId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetVendorName", new object[] {
                        readerId}, callback, asyncState);
        }
        
        public string EndGetVendorName(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends the reader id and returns the info text as the service sends it, with no parsing
        /// here.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#GetReaderInfo", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string GetReaderInfo(string readerId) {
            object[] results = this.Invoke("GetReaderInfo", new object[] {
                        readerId});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Async form of GetReaderInfo, finished by EndGetReaderInfo.
        /// </summary>
        public System.IAsyncResult BeginGetReaderInfo(string readerId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetReaderInfo", new object[] {
                        readerId}, callback, asyncState);
        }
        
        public string EndGetReaderInfo(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// GetReaderState returns an RFIDReaderStates value. The serializer maps the reply text to
        /// an enum member by name, not by number.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#GetReaderState", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public RFIDReaderStates GetReaderState(string readerId) {
            object[] results = this.Invoke("GetReaderState", new object[] {
                        readerId});
            return ((RFIDReaderStates)(results[0]));
        }
        
        /// <summary>
        /// Async form of GetReaderState, finished by EndGetReaderState.
        /// </summary>
        public System.IAsyncResult BeginGetReaderState(string readerId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetReaderState", new object[] {
                        readerId}, callback, asyncState);
        }
        
        public RFIDReaderStates EndGetReaderState(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RFIDReaderStates)(results[0]));
        }
        
        /// <summary>
        /// Enable, Disable and Reconnect declare no return element, so Invoke's result array is
        /// discarded. Success is signalled only by the call returning without an exception.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#Enable", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        public void Enable(string readerId) {
            // The result array is ignored because this operation returns nothing; a fault still
            // throws from Invoke.
            this.Invoke("Enable", new object[] {
                        readerId});
        }
        
        /// <summary>
        /// Async form of Enable.
        /// </summary>
        public System.IAsyncResult BeginEnable(string readerId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("Enable", new object[] {
                        readerId}, callback, asyncState);
        }
        
        /// <summary>
        /// EndEnable must still be called, because it is the only place a failed Enable request
        /// becomes visible as an exception.
        /// </summary>
        public void EndEnable(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// Disable has the same shape as Enable, but a different operation name and SOAPAction.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#Disable", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        public void Disable(string readerId) {
            this.Invoke("Disable", new object[] {
                        readerId});
        }
        
        /// <summary>
        /// Async form of Disable, finished by EndDisable.
        /// </summary>
        public System.IAsyncResult BeginDisable(string readerId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("Disable", new object[] {
                        readerId}, callback, asyncState);
        }
        
        /// <summary>
        /// Called only to finish the request and raise any fault; there is no value to return.
        /// </summary>
        public void EndDisable(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// Reconnect sends the reader id and returns nothing, so failure shows up only as an
        /// exception.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#Reconnect", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        public void Reconnect(string readerId) {
            this.Invoke("Reconnect", new object[] {
                        readerId});
        }
        
        /// <summary>
        /// Async form of Reconnect, finished by EndReconnect.
        /// </summary>
        public System.IAsyncResult BeginReconnect(string readerId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("Reconnect", new object[] {
                        readerId}, callback, asyncState);
        }
        
        public void EndReconnect(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
        
        /// <summary>
        /// GetReaderCount, GetReaders, GetVersion and InitializeLifetimeService take no arguments.
        /// They still pass an empty array, not null, to match their parameterless signatures.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#GetReaderCount", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public int GetReaderCount() {
            // The int reply is unboxed from index 0; for example, a reply element holding 2 gives
            // 2.
            object[] results = this.Invoke("GetReaderCount", new object[0]);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Async form of GetReaderCount; the empty argument array is passed the same way as in the
        /// blocking call.
        /// </summary>
        public System.IAsyncResult BeginGetReaderCount(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetReaderCount", new object[0], callback, asyncState);
        }
        
        public int EndGetReaderCount(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// GetReaders returns an encoded string array that the serializer rebuilds into a new
        /// string[].
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#GetReaders", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string[] GetReaders() {
            object[] results = this.Invoke("GetReaders", new object[0]);
            return ((string[])(results[0]));
        }
        
        /// <summary>
        /// Async form of GetReaders, finished by EndGetReaders.
        /// </summary>
        public System.IAsyncResult BeginGetReaders(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetReaders", new object[0], callback, asyncState);
        }
        
        public string[] EndGetReaders(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string[])(results[0]));
        }
        
        /// <summary>
        /// Returns the service's version string with no arguments sent.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:service.example/rfidreaderservice#GetVersion", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string GetVersion() {
            object[] results = this.Invoke("GetVersion", new object[0]);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Async form of GetVersion, finished by EndGetVersion.
        /// </summary>
        public System.IAsyncResult BeginGetVersion(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetVersion", new object[0], callback, asyncState);
        }
        
        public string EndGetVersion(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Unlike the other operations, this SOAPAction starts with the request namespace followed
        /// by '#', not a urn. The base chain of SoapHttpClientProtocol includes MarshalByRefObject,
        /// which declares a virtual method with this same signature. This declaration therefore
        /// hides it: a call through a base-typed reference runs the inherited local method, not
        /// this remote call.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService#InitializeLifetimeService", RequestNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService.RFID" +
            "ReaderService/RFIDReaderService", ResponseNamespace="http://schemas.microsoft.com/clr/nsassem/RenriTia.RFIDWebServices.RFIDReaderService." +
            "RFIDReaderService/RFIDReaderService")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public object InitializeLifetimeService() {
            object[] results = this.Invoke("InitializeLifetimeService", new object[0]);
            // The object's runtime type depends on the type the serializer reads from the reply,
            // so callers must test or cast it themselves.
            return ((object)(results[0]));
        }
        
        /// <summary>
        /// Async form of the remote InitializeLifetimeService call, finished by
        /// EndInitializeLifetimeService.
        /// </summary>
        public System.IAsyncResult BeginInitializeLifetimeService(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("InitializeLifetimeService", new object[0], callback, asyncState);
        }
        
        public object EndInitializeLifetimeService(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((object)(results[0]));
        }
    }
    
    /// <summary>
    /// Passed as the second argument of PollTagData. SoapType fixes the encoded type name and
    /// namespace written for this class. Those must match the service's own definition of the type,
    /// or the service cannot bind the argument. This class and ReadTagDataOutputParameters use a
    /// different namespace string from the later types, so each attribute must be kept as it is.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("PollTagDataInputParameters", "http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/KTIRFID%2C%20Version%3" +
        "D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class PollTagDataInputParameters {
        
        /// <summary>
        /// Public fields become encoded elements named after the field, so renaming one changes the
        /// message. Unset ints are still sent as 0; a fresh instance sends noOfTag 0 and timeOut 0.
        /// </summary>
        public int noOfTag;
        
        public int timeOut;
    }
    
    /// <summary>
    /// Reply of ReadTagData. numberOfTags and tags arrive as separate elements, and nothing here
    /// checks that numberOfTags equals tags.Length. Iterate over tags itself, checking for null
    /// first, since the field stays null when the reply carries no tags element.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("ReadTagDataOutputParameters", "http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/KTIRFID%2C%20Version%3" +
        "D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class ReadTagDataOutputParameters {
        
        /// <summary>
        /// commandEcho, executeStatus and errorDescription are plain strings that the proxy never
        /// interprets; any success check belongs to caller code.
        /// </summary>
        public string commandEcho;
        
        public int numberOfTags;
        
        public RFIDWSTag[] tags;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    /// <summary>
    /// One tag record, used both in PollTagData arrays and in the tags fields of the read replies.
    /// It is registered on the proxy through SoapInclude, which is why the serializer can place it
    /// in encoded arrays.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"RFIDWSTag", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class RFIDWSTag {
        
        public string tagSerialNo;

        /// <summary>
        /// A byte array is encoded as base64 text on the wire and decoded back into a new array on
        /// arrival.
        /// </summary>
        public byte[] tagData;

        public string vendorName;

        public string description;

        public string tagName;

        public string readerId;

        public string filterId;

        /// <summary>
        /// tagSNSizeInBytes and tagDataSizeInBytes are separate ints. Nothing here ties them to
        /// tagSerialNo's length or tagData.Length, so callers should not assume they agree.
        /// </summary>
        public int tagSNSizeInBytes;

        public int tagDataSizeInBytes;

        public string tagDataXml;

        public string EPCTagSN_URN;

        public string eventType;
    }

    /// <summary>
    /// Argument of ReadTagData. The three int fields are sent as they stand, with no range check
    /// here; units and limits are up to the service.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"ReadTagDataInputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class ReadTagDataInputParameters {
        
        public int startAddress;
        
        public int readLength;
        
        public int timeout;
    }

    /// <summary>
    /// Reply of ReadTagID. It has the same fields as ReadTagDataOutputParameters but a distinct
    /// encoded type name, so the two classes cannot stand in for each other.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"ReadTagIDOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class ReadTagIDOutputParameters {
        
        public string commandEcho;
        
        public int numberOfTags;
        
        public RFIDWSTag[] tags;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    /// <summary>
    /// Reply of WriteTagData; it carries only status strings, with no echo of the written data.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"WriteTagDataOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class WriteTagDataOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    /// <summary>
    /// Argument of WriteTagData. writeLength is sent separately and is never derived from
    /// writeData.Length. For example, a four-element writeData with writeLength left at 0 is sent
    /// with 4 items and length 0, so callers must set both.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"WriteTagDataInputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class WriteTagDataInputParameters {
        
        public int timeout;
        
        public int startAddress;
        
        public int writeLength;
        
        /// <summary>
        /// Int16 items are encoded as short values, one element per array item.
        /// </summary>
        public System.Int16[] writeData;
    }

    /// <summary>
    /// Reply of WriteTagID, holding status strings only.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"WriteTagIDOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class WriteTagIDOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    /// <summary>
    /// Argument of WriteTagID. As in WriteTagDataInputParameters, writeLength is independent of
    /// writeData's actual length.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"WriteTagIDInputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class WriteTagIDInputParameters {
        
        public int writeLength;
        
        public System.Int16[] writeData;
    }

    /// <summary>
    /// Reply of StartContinuousRead; it shares field names with other status replies but has its
    /// own encoded type name.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"StartContinuousReadOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class StartContinuousReadOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    /// <summary>
    /// Reply of StopContinuousRead, with the same three status strings.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"StopContinuousReadOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class StopContinuousReadOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    /// <summary>
    /// Reply of AddALEListener; besides the status strings it adds ALEId.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"AddALEOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class AddALEOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
        
        /// <summary>
        /// The listener identifier returned by the service; pass it to
        /// RemoveALEInputParameters.ALEID when removing this listener.
        /// </summary>
        public string ALEId;
    }

    /// <summary>
    /// Argument of AddALEListener. timeInterval is sent as an int with no range check; left unset
    /// it goes out as 0.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"AddALEInputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class AddALEInputParameters {
        
        public int timeInterval;
    }

    /// <summary>
    /// Reply of RemoveALEListener, with status strings only.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"RemoveALEOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class RemoveALEOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    /// <summary>
    /// Argument of RemoveALEListener. The field name ALEID becomes its element name, so it must
    /// keep this exact casing.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"RemoveALEInputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class RemoveALEInputParameters {
        
        public string ALEID;
    }

    /// <summary>
    /// Reply of RemoveAllALEListener, with the same status strings as the single-listener removal.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"RemoveAllALEOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class RemoveAllALEOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
    }

    /// <summary>
    /// Encoded SOAP writes and reads enum members by name, so replies must use exactly these
    /// spellings. Text not among them makes deserialization throw an InvalidOperationException. The
    /// explicit numbers matter only inside this process; for example, casting 3 to RFIDReaderStates
    /// gives Active.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"RFIDReaderStates", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public enum RFIDReaderStates {
        
        /// <summary>
        /// Zero is also default(RFIDReaderStates), so an enum variable that was never assigned
        /// reads as Inaccessible.
        /// </summary>
        Inaccessible = 0,
        
        Unknown = 1,
        
        Error = 2,
        
        Active = 3,
        
        Inactive = 4,
        
        Disabled = 5,
    }

    /// <summary>
    /// Reply of GetALEListeners. ALEList stays null if the reply has no list element, so check for
    /// null before iterating.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute(@"GetALEOutputParameters", @"http://schemas.microsoft.com/clr/nsassem/RenriTia.RFID.WebService/VALMEZA%2C%20Version%3D1.0.1992.29625%2C%20Culture%3Dneutral%2C%20PublicKeyToken%3Dnull")]
    public class GetALEOutputParameters {
        
        public string commandEcho;
        
        public string executeStatus;
        
        public string errorDescription;
        
        public string[] ALEList;
    }
}

/// <summary>
/// Holds two static Hashtable fields that every caller in the application domain shares. There is
/// no initializer here, so both stay null until some code assigns them. A Hashtable supports many
/// concurrent readers with one writer, so code that writes from several threads needs its own lock.
/// </summary>
internal class SharedTables {

    internal static System.Collections.Hashtable FirstTable;

    internal static System.Collections.Hashtable SecondTable;
}
