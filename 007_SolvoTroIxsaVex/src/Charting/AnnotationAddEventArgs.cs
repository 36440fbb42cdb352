using System;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Web.UI;
using System.Web;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Event args for the annotation add event.  Gets and Sets a pointer to the Annotation
	/// reference.
	/// </summary>
	public class AnnotationAddEventArgs : EventArgs
	{

		#region data elements
		private Annotation propAnnotation = null;
		#endregion

		#region Properties

		/// <summary>
		/// Sets and Gets the Annotation reference.
		/// </summary>
		public Annotation Annotation 
		{ 
			// Plain getter and setter; no event is raised on change.
			get { return this.propAnnotation; }
			set { this.propAnnotation = value; }
		}
		#endregion

		#region Constructors

		/// <summary>
		/// The default constructor does nothing.
		/// </summary>
		public AnnotationAddEventArgs() 
		{
		}

		/// <summary>
		/// The constructor with an annotation as an argument merely sets the annotation
		/// property to the value passed in.
		/// </summary>
		/// <param name="annotation">Annotation object.</param>
		public AnnotationAddEventArgs(Annotation annotation)
		{
			// The annotation may be null; nothing checks it.
			this.propAnnotation = annotation;
		}
		#endregion

	}
}
