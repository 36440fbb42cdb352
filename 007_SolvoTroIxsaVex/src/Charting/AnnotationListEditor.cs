using System;
using System.ComponentModel.Design;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// This the annotation list editor object that the PropertyJumpUI
	/// Uses to editor the Annotations Collection.
	/// </summary>
	public class AnnotationListEditor : CollectionEditor
	{
		
		#region Constructors
		/// <summary>
		/// This constructor hands the type data Annotations.
		/// </summary>
		/// <param name="pType">The type the property jump will be working with.</param>
		public AnnotationListEditor(System.Type pType) : base(pType)
		{
		}
		#endregion

		#region CollectionEditor overrides
		/// <summary>
		/// This method returns the type annotation.
		/// </summary>
		/// <returns>The type of the object that will be used in the editor.</returns>
		protected override Type CreateCollectionItemType()
		{
		  // The editor's Add button creates items of this type.
		  return typeof(Annotation);
		}

		/// <summary>
		/// This method creates a new Annotation instance based on the value passed in.
		/// </summary>
		/// <param name="itemType">The type Annotation.</param>
		/// <returns>A data Annotation instance.</returns>
		protected override object CreateInstance(Type itemType)
		{
			if (itemType == typeof(Annotation))
			{
				// New items get their font sized to the bounding rectangle before they are shown
				// in the editor.
				Annotation annotation = new Annotation();
				annotation.AutoSizeFontBasedOnBoundingRect();
				return annotation;
			}
			// Any other item type yields null.
			return null;
		}

		/// <summary>
		/// This method determines whether a given Annotation can be removed or not.
		/// This version always returns true.
		/// </summary>
		/// <param name="value">The Annotation to be removed from the collection.</param>
		/// <returns>True</returns>
		protected override bool CanRemoveInstance(object value)
		{
			// Every annotation may be removed from the editor.
			return true;
		}

		/// <summary>
		/// The collection editor used by the property jump indicating that 
		/// this property jump will work only on one Annotation at a time.
		/// Since we are working with only one annotation in our kickstart
		/// version - we return false.
		/// </summary>
		protected override bool CanSelectMultipleInstances()
		{
			// The editor works with one annotation at a time.
			return false;
		}
		/// <summary>
		/// This method removes Annotations from the collection as the user is making
		/// changes in the property jump.
		/// </summary>
		/// <param name="editValue">The annotation collection object.</param>
		/// <param name="value">The object to be removed - in this case an annotation.</param>
		/// <returns>The edit value (the AnnotationCollection).</returns>
		protected override object SetItems(object editValue, object[] value)
		{	
			AnnotationCollection annotationCollection = (AnnotationCollection) editValue;
			
			// The collection is emptied with RemoveRange, which bypasses Remove, so old items keep
			// any change handlers they had.
			annotationCollection.RemoveRange(0, annotationCollection.Count);
			int x;
			for (x = 0; x < value.Length; x++)
			{
				Annotation annotation = (Annotation)value[x];
				// Re-adding through Add rewires handlers and raises the add event for each item
				// when a consumer is set.
				annotationCollection.Add(annotation);
			}
	
			PropertyEventArgs e = new PropertyEventArgs();
			// One change notification with a null sender tells the consumer the whole list
			// changed; consumer must be set or this throws.
			annotationCollection.consumer.PropertyChangedHandler(null, e);

			// Tells the designer the component changed so the edit is marked dirty and persisted.
			base.Context.OnComponentChanged();
			return editValue;
		}
		
		/// <summary>
		/// This method gets an Annotation from an Annotation Collection.
		/// </summary>
		/// <param name="editValue">An Annotation Collection</param>
		/// <returns>An Array of Object values that approximately represents an Annotation.</returns>
		protected override object[] GetItems(object editValue)
		{
			// Returns a snapshot array; editing it does not change the collection until SetItems
			// runs.
			return ((System.Collections.ArrayList)editValue).ToArray();
		}
		#endregion
	}
}
