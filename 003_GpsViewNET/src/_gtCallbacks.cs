/*
 * Declares unsafe progress delegates (begin with a maximum, position updates, end) that each take
 * a raw context pointer, plus a two-object comparison interface returning an int.
 */
namespace GpsViewNET
{
	internal unsafe delegate void fpOnProgressBegin(void* Context, int nMax);
	internal unsafe delegate void fpOnProgress(void* Context, int nPosition);
	internal unsafe delegate void fpOnProgressEnd(void* Context);
	
	internal interface gtICompare
	{
		int Compare(gtObject obj1,gtObject obj2);
	}
}
