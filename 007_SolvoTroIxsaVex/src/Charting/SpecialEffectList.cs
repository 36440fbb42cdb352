using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections;
using System.Reflection;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	#region Type Converters

    /// <summary>
    /// Declares a collection of special effect objects.
    /// </summary>
	/// <remarks>
	/// The <b>SpecialEffectList</b> encapsulates a collection of 
	/// <see cref="SolvoTro.IxsaVex.Charting.SpecialEffectBase"/> and inherited
	/// objects that belong to either a background or a border.
	/// </remarks> 
    [Browsable(true), DefaultProperty("Type"), 
    Description("Click to see Special Effects list."), CLSCompliant(true)]
	public class SpecialEffectList : ArrayList
	{
		#region Fields
        /// <summary>
        /// A list is meant to have only one of background or border set; Add and Remove wire
        /// handlers only when exactly one is non-null, so with both or neither set items are stored
        /// but not hooked to any parent.
        /// </summary>
        internal Background background = null;
        internal Border border = null;	
		#endregion 
	
		#region Methods
        internal void SetBackgroundBackPointer(Background background1)
        {
            background = background1;
        }
        internal void SetBorderBackPointer(Border border1)
        {
            border = border1;
        }

        /// <summary>
        /// Items must be SpecialEffectBase or derived; any other object throws InvalidCastException
        /// before it reaches the list, because the cast runs before base.Add.
        /// </summary>
        public override int Add(object value)
        {
            // backpointers to either Background or Border parent
            if (background != null && border == null)
            {
                ((SpecialEffectBase)value).PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(background.SpecialEffectPropertyChangedHandler);
            }
            else if (border != null && background == null)
            {
                ((SpecialEffectBase)value).SetBorder(border); // more backpointers doing the double backpointer thing...used to create line width to affect shadow
                ((SpecialEffectBase)value).PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(border.SpecialEffectPropertyChangedHandler);
            }

            // The handler is subscribed before the item is stored, so adding the same effect twice
            // subscribes the parent twice and it receives each change twice.
            return base.Add(value);
        }

        /// <summary>
        /// Each unsubscribe builds a new delegate for the same target and method, which matches the
        /// one added in Add, so removal detaches it; a null value returns without touching the
        /// list.
        /// </summary>
        public override void Remove(object value)
        {   
            if (value == null)
                return;

            // backpointers to either Background or Border parent
            if (background != null && border == null)
            {
                ((SpecialEffectBase)value).PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(background.SpecialEffectPropertyChangedHandler);
            }
            else if (border != null && background == null)
            {
                ((SpecialEffectBase)value).PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(border.SpecialEffectPropertyChangedHandler);
            }

            // Unhooking happens even when the item is not in the list, since base.Remove of a
            // missing item does nothing.
            base.Remove(value);
        }

        /// <summary>
        /// Each effect gets an effectType child holding its full type name, which ReadProperties
        /// needs to recreate the right subclass.
        /// </summary>
        public XmlElement WriteProperties(XmlDocument doc, TemplateFlags flags, string nodeName)
        {
            XmlElement collectionElement = doc.CreateElement(nodeName);

            for (int i = 0; i < this.Count; ++i)
            {
                try                
                {
                    SpecialEffectBase specialEffect = (SpecialEffectBase)this[i];
                    XmlNode specialEffectNode = specialEffect.WriteProperties(doc, flags, "specialEffect");
                    // A null node from the effect is skipped, and a failing effect does not
                    // stop the ones after it from being written.
                    if (null != specialEffectNode)
                    {
                        XmlHelper.WriteElementString(doc, specialEffectNode, "effectType", specialEffect.GetType().ToString());
                        collectionElement.AppendChild(specialEffectNode);
                    }
                }
                catch (Exception)
                {
                }
            }

            // An empty list returns null rather than an empty element, so callers must null-check
            // before appending.
            if (!collectionElement.HasChildNodes)
                collectionElement = null;

            return collectionElement;
        }

        /// <summary>
        /// Loaded effects are appended to whatever the list already holds; the list is not cleared
        /// first.
        /// </summary>
        public void ReadProperties(XmlNode node, TemplateFlags flags)
        {
            try
            {
                XmlNodeList childNodes = node.SelectNodes("specialEffect");
                if (0 == childNodes.Count)
                    return;

                for (int i = 0; i < childNodes.Count; ++i)
                {
                    SpecialEffectBase specialEffect = null;
                    string effectType = XmlHelper.ReadElementString(childNodes[i], "effectType");
                    Assembly assembly = Assembly.GetExecutingAssembly();
                    // The type is looked up only in the executing assembly, and throwOnError true
                    // makes an unknown name throw, which ends the whole load at that item.
                    Type specialEffectType = assembly.GetType(effectType, true);
                    specialEffect = (SpecialEffectBase)Activator.CreateInstance(specialEffectType);
                    if (null != specialEffect)
                    {
                        specialEffect.ReadProperties(childNodes[i], flags);
                        // Add is used rather than base.Add so loaded effects are wired to the
                        // parent just like ones added in code.
                        Add(specialEffect);
                    }
                }
            }
            catch (Exception)
            {
            }
        }
		#endregion	// Methods
	}

	///<summary>
	/// Collection editor for the <see cref="SpecialEffectList"/> to allow designtime 
    /// manipulation of each contained <see cref="SpecialEffectBase"/>.
    /// <seealso cref="SolvoTro.IxsaVex.Charting.SpecialEffectList"/>
	/// <seealso cref="SolvoTro.IxsaVex.Charting.SpecialEffectBase"/>
	/// <seealso cref="SolvoTro.IxsaVex.Charting.CircularLighting"/>
	/// <seealso cref="SolvoTro.IxsaVex.Charting.LightSpot"/>
	/// <seealso cref="SolvoTro.IxsaVex.Charting.RectangularDiagonalLighting"/>
	/// <seealso cref="SolvoTro.IxsaVex.Charting.RectangularLighting"/>
	/// </summary>
	public class SpecialEffectListEditor : CollectionEditor
	{
		/// <summary>
		/// The four types offered in the designer's add menu; CreateInstance and SetItems handle
		/// exactly these, so a new effect type must be added in all three places.
		/// </summary>
		private Type[] types = 
		{ 
			typeof( CircularLighting ), 
			typeof( RectangularDiagonalLighting ), 
			typeof( LightSpot ),
			typeof( RectangularLighting )
		};
		
        private Background background = null;
        private Border border = null;

		///<summary>
		/// SpecialEffectListEditor constructor. 
		/// </summary>
		/// <param name="type">Type of SpecialEffectList</param> 
		public SpecialEffectListEditor( Type type ) : base( type ) 
		{}
		
		///<summary>
		/// Returns the special effect types that can be created by this editor.
		/// </summary>
		/// <value>
		/// Array of special effect Types.
		/// </value>
		protected override Type[] CreateNewItemTypes() { return types; }
		
		///<summary>
	    /// Gets the data type of this collection's items.
        /// </summary>
		/// <value>
		/// The <see cref="SolvoTro.IxsaVex.Charting.CircularLighting"/> type.
		/// </value>	    
		protected override Type CreateCollectionItemType() 
		{ 
			// Single default item type for the editor; the types array above is what drives the
			// add choices.
			return typeof( CircularLighting ); 
		}
		
        ///<summary>
        /// Creates a new SpecialEffect collection instance.
        /// </summary>
        /// <param name="itemType">
        /// The type of SpecialEffect item to create.
        /// </param>
        /// <returns>
        /// A new SpecialEffect collection instance of the specified type.
        /// </returns>
        /// <seealso cref="SolvoTro.IxsaVex.Charting.SpecialEffectBase"/>
        /// <seealso cref="SolvoTro.IxsaVex.Charting.CircularLighting"/>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.RectangularDiagonalLighting"/>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.LightSpot"/>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.RectangularLighting"/>
        protected override Object CreateInstance(Type itemType)
        {
            // Any type not listed below yields null.
            SpecialEffectBase specialEffect = null;

            if (itemType == typeof(CircularLighting))
            {
                specialEffect = new CircularLighting();
            }
            else if (itemType == typeof(RectangularDiagonalLighting))
            {
                specialEffect = new RectangularDiagonalLighting();
            }
            else if (itemType == typeof(LightSpot))
            {
                specialEffect = new LightSpot();
            }
            else if (itemType == typeof(RectangularLighting))
            {
                specialEffect = new RectangularLighting();
            }
                       
            return specialEffect;
        }
        
        ///<summary>
        /// Gets a value indicating whether you can remove instances of the specified collection item type.
        /// </summary>
        /// <param name="value">
        /// The types of SpecialEffects to remove.
        /// </param>
        /// <returns>
        /// <b>true</b> if you can remove the instances of the SpecialEffect collection item type; otherwise, <b>false</b>.
        /// </returns>
        /// <seealso cref="SolvoTro.IxsaVex.Charting.SpecialEffectBase"/>
        /// <seealso cref="SolvoTro.IxsaVex.Charting.CircularLighting"/>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.RectangularDiagonalLighting"/>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.LightSpot"/>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.RectangularLighting"/>
        protected override bool CanRemoveInstance(object value)
        {
            return true;
        }

        ///<summary>
        /// Gets a value indicating whether this editor can select multiple special effect items.
        /// </summary>
        /// <returns>
        /// <B>true</B> if this editor can select multiple SpecialEffect instance; otherwise <B>false</B>.
        /// </returns>
        protected override bool CanSelectMultipleInstances()
        {
            return false;
        }
         
        ///<summary>
        /// Sets the specified array of items as the current items collection for the System.Windows.Forms.Design.CollectionEditor.
        /// </summary>
        /// <param name="editValue">
        /// The collection to edit. 
        /// </param>
        /// <param name="value">
        /// An array of specialEffect objects to set as the current items.
        /// </param>
        /// <returns>The newly created collection object</returns>
        /// <seealso cref="SolvoTro.IxsaVex.Charting.SpecialEffectBase"/>
        /// <seealso cref="SolvoTro.IxsaVex.Charting.CircularLighting"/>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.RectangularDiagonalLighting"/>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.LightSpot"/>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.RectangularLighting"/>
        protected override object SetItems(object editValue, object[] value)
        {      
            SpecialEffectList specialEffectList = editValue as SpecialEffectList;
            
            if (specialEffectList != null)
            {
                // The list is emptied with RemoveRange, which does not go through the overridden
                // Remove, so old items keep their handler subscriptions; items kept in the edit
                // are then subscribed again by Add.
                specialEffectList.RemoveRange(0, specialEffectList.Count);
                for (int i = 0; i < value.Length; ++i)
                {    
                    // Exact type matches only; a subclass of one of these effects is dropped from
                    // the list.
                    if (typeof( CircularLighting ) == value[i].GetType())
                    {
                        CircularLighting specialEffect = value[i] as CircularLighting;
                        specialEffectList.Add(specialEffect);
                    }
                    else if (typeof( RectangularDiagonalLighting ) == value[i].GetType())
                    {
                        RectangularDiagonalLighting specialEffect = value[i] as RectangularDiagonalLighting;
                        specialEffectList.Add(specialEffect);
                    }
                    else if (typeof( LightSpot ) == value[i].GetType())
                    {
                        LightSpot specialEffect = value[i] as LightSpot;
                        specialEffectList.Add(specialEffect);
                    }
                    else if (typeof( RectangularLighting ) == value[i].GetType())
                    {
                        RectangularLighting specialEffect = value[i] as RectangularLighting;
                        specialEffectList.Add(specialEffect);
                    }
                }
                
                // The parent is told once after rebuilding, with a null sender, so it repaints
                // even when no item raised its own change event.
                PropertyEventArgs propArgs = new PropertyEventArgs();
                if (specialEffectList.background != null && specialEffectList.border == null)
                {
                    specialEffectList.background.SpecialEffectPropertyChangedHandler(null, propArgs);
                }
                else if (specialEffectList.border != null && specialEffectList.background == null)
                {
                    specialEffectList.border.SpecialEffectPropertyChangedHandler(null, propArgs);
                }

                // Notifies the designer so the edit is marked as a change and persisted.
                this.Context.OnComponentChanged();
            }
            
            return editValue;
        }
        
        ///<summary>
        /// Gets the items of the specified collection for editing.
        /// </summary>
        /// <param name="editValue">
        /// The collection to edit. 
        /// </param>
        /// <returns>
        /// An array of specialEffect objects to edit.
        /// </returns>
        /// <seealso cref="SolvoTro.IxsaVex.Charting.SpecialEffectBase"/>
        /// <seealso cref="SolvoTro.IxsaVex.Charting.CircularLighting"/>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.RectangularDiagonalLighting"/>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.LightSpot"/>
		/// <seealso cref="SolvoTro.IxsaVex.Charting.RectangularLighting"/>
        protected override object[] GetItems(object editValue)
        {
            // Assumes editValue is a SpecialEffectList; any other value gives a null and a
            // NullReferenceException on the next line.
            SpecialEffectList specialEffectList = editValue as SpecialEffectList;
            if (specialEffectList.background != null && specialEffectList.border == null)
            {
                background = specialEffectList.background;
            }
            else if (specialEffectList.border != null && specialEffectList.background == null)
            {
                border = specialEffectList.border;
            }
           
            return ((ArrayList)editValue).ToArray();
        }
        
	}

	#endregion	
}
