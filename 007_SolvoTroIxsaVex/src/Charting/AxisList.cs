/*
 * Keeps axes in a Hashtable keyed by AxisTypes. AxisMap and GetAxisMap both return that same
 * table, and the indexer casts the entry it finds to AxisBase, giving null when the key is
 * missing.
 */
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;

namespace SolvoTro.IxsaVex.Charting
{
	public class AxisList
	{
		public Hashtable AxisMap
		{
			get	{ return axisMap;		}
			set {}  
		}
  
		internal PropertyDescriptorCollection axisPropCollection = null;

		Hashtable axisMap = new Hashtable();
  
		public AxisList( ){}

		public Hashtable GetAxisMap()
		{
			return axisMap;
		}
		public AxisBase this[AxisTypes axisType]
		{
			get	{return (AxisBase)axisMap[axisType];}
			set {}
		}
	}
}
