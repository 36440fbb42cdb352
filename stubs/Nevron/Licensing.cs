// Stand-in for the diagram core's licence manager (namespace Nevron). There is no licence here, so it
// refuses: RequestTypeInstantiationPermission throws a LicenseException for every type, unless a test's
// own call to GrantTypeInstantiationPermission has granted that type beforehand. Nothing in the product,
// its example or its settings grants anything.
using System;
using System.Collections;
using System.ComponentModel;

namespace Nevron
{
	public enum PlatformType
	{
		All,
		WinForm,
		WebForm
	}

	public enum EditionType
	{
		Standard,
		Professional,
		Enterprise
	}

	/// <summary>The licence manager; one product licence per suite member.</summary>
	public sealed class NLicenseManager
	{
		private static readonly NLicenseManager s_Instance = new NLicenseManager();
		private readonly NProductLicense m_Diagram = new NProductLicense("Diagram");

		private NLicenseManager()
		{
		}

		public static NLicenseManager Instance { get { return s_Instance; } }

		public NProductLicense Diagram { get { return m_Diagram; } }
	}

	/// <summary>One product's licence: it grants nothing on its own.</summary>
	public sealed class NProductLicense
	{
		private readonly string m_Product;
		private readonly Hashtable m_Granted = new Hashtable();

		internal NProductLicense(string product)
		{
			m_Product = product;
		}

		/// <summary>Throws unless a test has granted the type.</summary>
		public void RequestTypeInstantiationPermission(Type type, PlatformType platform, EditionType edition)
		{
			lock(m_Granted)
			{
				if(m_Granted.ContainsKey(type))
					return;
			}

			throw new LicenseException(type, null, "No " + m_Product + " " + edition + " licence is installed: " + type.Name + " cannot be created.");
		}

		/// <summary>For tests only: lets the given type pass the check in this process.</summary>
		public void GrantTypeInstantiationPermission(Type type)
		{
			lock(m_Granted)
				m_Granted[type] = true;
		}
	}
}
