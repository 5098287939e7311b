
namespace RenriTia.Application.ListnerApplication
{
	public delegate void DataLossEventHandler(TagQueue bufObj, DataLossEventArgs e);
}
