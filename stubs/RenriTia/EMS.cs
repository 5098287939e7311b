// Stand-in for the RFID middleware client library: the EMS reader contracts.
using System;
using System.Collections;

namespace RenriTia.RFID.EMS
{
	public interface IEMSReader : IRFIDReader
	{
		void AddCustomReaderEventReceivedNextHandler(RFIDReaderEventHandler handler);
		void RemoveCustomReaderEventReceivedNextHandler(RFIDReaderEventHandler handler);
	}

	public interface IEMSReaderGWY01 : IEMSReader
	{
		void ReadControllerStatusList(Hashtable inParams, out Hashtable outParams);
	}

	public interface IEMSReaderHF0405_232 : IEMSReader
	{
		void BlockRead(Hashtable inParams, out Hashtable outParams);
	}

	public interface IEMSReaderHF0405_422 : IEMSReader
	{
		void BlockRead(Hashtable inParams, out Hashtable outParams);
	}

	public interface IEMSReaderHF0405_485 : IEMSReader
	{
		void BlockRead(Hashtable inParams, out Hashtable outParams);
	}

	public enum EMSInParamOpCode { AccessPassword, ReadMemoryBank, ReadLength }

	public enum EMSCommandErrors { None, NoTag, AddressOutOfRange, ReaderFault }
}
