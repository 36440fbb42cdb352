using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// The images of the components. The art is missing, so every image is a blank placeholder.
	/// </summary>
	public sealed class NDWFCR
	{
		private NDWFCR()
		{
		}

		/// <summary>
		/// Gets the image list and index of a command's image.
		/// </summary>
		public static bool GetCommandImageInfo(DiagramCommand command, out ImageList imageList, out int imageIndex)
		{
			imageList = CommandImages;
			imageIndex = (int)command;
			return imageIndex >= 0 && imageIndex < imageList.Images.Count;
		}

		/// <summary>
		/// The images of the property browser's modes.
		/// </summary>
		public static ImageList ImageListPropertyBrowser
		{
			get
			{
				if (s_PropertyBrowserImages == null)
					s_PropertyBrowserImages = CreateImageList(Enum.GetValues(typeof(PropertyBrowserMode)).Length);
				return s_PropertyBrowserImages;
			}
		}

		/// <summary>
		/// The image of the property browser's refresh button.
		/// </summary>
		public static Bitmap BitmapRefreshPropertyBrowserButton
		{
			get
			{
				return new Bitmap(16, 16);
			}
		}

		private static ImageList CommandImages
		{
			get
			{
				if (s_CommandImages == null)
					s_CommandImages = CreateImageList(Enum.GetValues(typeof(DiagramCommand)).Length);
				return s_CommandImages;
			}
		}

		private static ImageList CreateImageList(int count)
		{
			ImageList imageList = new ImageList();
			imageList.ImageSize = new Size(16, 16);
			for (int i = 0; i < count; i++)
				imageList.Images.Add(new Bitmap(16, 16));
			return imageList;
		}

		private static ImageList s_CommandImages;
		private static ImageList s_PropertyBrowserImages;
	}

	/// <summary>
	/// The licence provider of the components. No licence is installed, so it grants none.
	/// </summary>
	public class NDWFCLicenseProvider : LicenseProvider
	{
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			return null;
		}
	}
}
