// The licence classes that VBChartWin, VBChartWeb, LiveVBChart and the widget controls name. No key exists
// and none is made: the provider grants no licence, so LicenseManager.Validate refuses and each control
// shows its 'Unlicensed copy' notice.
using System;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	public class GSTLicenseProvider : LicenseProvider
	{
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			if (allowExceptions)
				throw new LicenseException(type, instance, "No licence for " + type.Name + " is installed.");
			return null;
		}
	}

	public class GSTLicense : License
	{
		private readonly string key;

		public GSTLicense(string key)
		{
			this.key = key;
		}

		public override string LicenseKey
		{
			get { return key; }
		}

		public override void Dispose()
		{
		}
	}
}
