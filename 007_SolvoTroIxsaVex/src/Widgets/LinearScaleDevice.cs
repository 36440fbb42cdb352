/*
 * Supplies the geometry for scale widgets whose scale is a straight line on the left, right, top
 * or bottom edge of a scale rectangle, optionally reversed. Layout computes transformRatio, pixels
 * per scale unit, from the world extents and the value range; TransformValueToScreenPoint and
 * GetScaleValue use it to map values to pixels and back. PaintScale walks from
 * GetFirstTickPosition in steps from GetNextTickPosition, drawing major ticks, labels, minor ticks
 * and an axis line, while PaintFillConditions shades value bands across the rectangle. Subclasses
 * draw the device in PaintLinearScaleDevice, and position, thickness and reverse flag round-trip
 * through XML.
 */
namespace SolvoTro.IxsaVex.Widgets
{

	using System;
	using System.Collections;
	using System.ComponentModel;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;
	using SolvoTro;
	using SolvoTro.IxsaVex.Charting;


	/// <devdoc>
	/// <para>Summary description for ScaleDevice.</para>
	/// </devdoc>
	[Browsable(true), CLSCompliant(true), Description("Expand to see the linear gauge Options")]
	public abstract partial class LinearScaleDevice : ScaleDeviceBase
	{
		//---------------------- Properties - ScalePosition -------------------------
		private ScalePosition propScalePosition = ScalePosition.Right;
		/// <devdoc>
		/// Public property to retrieve and set the position of a scale.
		/// </devdoc>
		[NotifyParentProperty(true), DefaultValue(ScalePosition.Right), Category("Scale"), Description("Defines the location of the scale labels.")]
		public virtual ScalePosition ScalePosition
		{
			get
			{
				return propScalePosition;
			}
			set
			{
				// Each of these setters stores the value and then raises FireChangedEvent, even
				// when the new value equals the old one.
				propScalePosition = value;
				FireChangedEvent();
			}
		}
		//---------------------- Properties - ScaleThickness -------------------------
		internal int propScaleThickness = 40;
		/// <devdoc>
		/// Public property to retrieve and set the scale thickness.
		/// </devdoc>
		[NotifyParentProperty(true), Browsable(true), DefaultValue(40), Category("Scale"), Description("Gets and sets the thickness of the scale.")]
		public virtual int ScaleThickness
		{
			get
			{
				return propScaleThickness;
			}
			set
			{
				propScaleThickness = value;
				FireChangedEvent();
			}
		}
		//---------------------- Properties - ReverseOrder -------------------------
		internal bool propReverseScale = false;
		/// <devdoc>
		/// Public property to retrieve and set how the scale values are drawn.
		/// </devdoc>
		[NotifyParentProperty(true), DefaultValue(false), Category("Scale"), Description("Determines whether scale values draw in the reverse direction.")]
		public virtual bool ReverseScale
		{
			get
			{
				return propReverseScale;
			}
			set
			{
				propReverseScale = value;
				FireChangedEvent();
			}
		}

		//---------------- Member Variables ---------------
		protected float minWorldExtent = 0;
		/// <summary>
		/// minWorldExtent and maxWorldExtent bound the scale along its axis in pixels, X for top
		/// and bottom scales and Y for left and right ones; every mapping below measures from them.
		/// </summary>
		protected float maxWorldExtent = 0;
		/// <summary>
		/// Pixels per scale unit, set to zero by OriginalReSizing when the scale rectangle is
		/// empty.
		/// </summary>
		protected float transformRatio = 0;
		/// <summary>
		/// scaleRect is the float rectangle used for mapping and tick placement; scaleRectInt is
		/// the integer rectangle used for background, border and fill painting.
		/// </summary>
		protected RectangleF scaleRect = new RectangleF(0, 0, 100, 400);
		protected Rectangle scaleRectInt = new Rectangle(0, 0, 100, 400);

		//-------------------- FillCondition -------------------
		internal ArrayList fillConditionList = new ArrayList();
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int FillConditionCount
		{
			get { return fillConditionList.Count; }
		}

		/// <summary>
		/// Subclasses draw the whole device here; PaintScaleDevice calls it and discards any
		/// exception it throws.
		/// </summary>
		protected abstract void PaintLinearScaleDevice(PaintEventArgs e);

		//====================================================
		private void CommonConstructor()
		{
		}

		//=========== Querying Functions ==========
		protected bool IsVertical()
		{
			// Left and Right scales run vertically and Top and Bottom horizontally; the mappings
			// below branch on this.
			if (ScalePosition.Left == propScalePosition || ScalePosition.Right == propScalePosition)
				return true;
			else
				return false;
		}


		//====================================================
		protected override void CalculateLayout()
		{
			try
			{
				// AutoReSize handles AutoSize mode, otherwise OriginalReSizing recomputes the
				// rectangle and ratio; exceptions from either are swallowed, leaving whatever
				// values were set before the failure.
				if (this.AutoSize)
					AutoReSize();
				else
					OriginalReSizing();
			}
			catch (System.Exception)
			{
			}
		}
		protected void OriginalReSizing()
		{
			CalculateScaleRect();

			if (scaleRect.Width <= 0 || scaleRect.Height <= 0)
			{
				transformRatio = 0;
				return;
			}

			// Example: extents 0 and 400 with scale values 0 to 100 give 400 / 100 = 4 pixels per
			// unit.
			transformRatio = (maxWorldExtent - minWorldExtent) / (float)(propScaleValueMax - propScaleValueMin);
		}

		//====================================================
		protected override void PaintScaleDevice(PaintEventArgs e)
		{
			try
			{
				PaintLinearScaleDevice(e);
			}
			catch (System.Exception)
			{
			}
		}
		//=======================================
		public override double GetScaleValue(PointF devicePoint)
		{
			// Returns 0 for an empty rectangle and also when the arithmetic throws.
			double value = 0;

			if (scaleRect.Width <= 0 || scaleRect.Height <= 0)
				return value;

			try
			{
				// Inverse of TransformValueToScreenPoint: horizontal values grow rightward unless
				// reversed, vertical values grow toward smaller Y unless reversed. Example with
				// extents 0 to 400, values 0 to 100 and ratio 4: a non-reversed vertical point at
				// Y 300 gives 100 - 300 / 4 = 25.
				if (propReverseScale && !IsVertical())
					value = propScaleValueMax - (devicePoint.X - minWorldExtent) / transformRatio;
				else if (!propReverseScale && !IsVertical())
					value = propScaleValueMin + (devicePoint.X - minWorldExtent) / transformRatio;
				else if (propReverseScale && IsVertical())
					value = propScaleValueMin + (devicePoint.Y - minWorldExtent) / transformRatio;
				else if (!propReverseScale && IsVertical())
					value = propScaleValueMax - (devicePoint.Y - minWorldExtent) / transformRatio;
			}
			catch (System.Exception)
			{
			}

			return value;
		}

		//-----------------------------
		public virtual PointF TransformValueToScreenPoint(double val)
		{
			// NaN coordinates are returned for an empty rectangle and remain the result if the
			// position matches no case.
			PointF screenPoint = new PointF(float.NaN, float.NaN);

			if (scaleRect.Width <= 0 || scaleRect.Height <= 0)
				return screenPoint;

			try
			{
				float scaleX;
				// The value's offset from ScaleValueMin times the ratio is measured from
				// minWorldExtent on non-reversed horizontal and reversed vertical scales, and back
				// from maxWorldExtent otherwise. Example: ratio 4, extents 0 to 400, minimum 0,
				// value 25 on a non-reversed vertical scale gives 400 - 100 = 300.
				if (propReverseScale && !IsVertical())
					scaleX = maxWorldExtent - (float)((val - ScaleValueMin) * transformRatio);
				else if (!propReverseScale && !IsVertical())
					scaleX = minWorldExtent + (float)((val - ScaleValueMin) * transformRatio);
				else if (propReverseScale && IsVertical())
					scaleX = minWorldExtent + (float)((val - ScaleValueMin) * transformRatio);
				else
					scaleX = maxWorldExtent - (float)((val - ScaleValueMin) * transformRatio);

				// The other coordinate is the rectangle edge on the side named by ScalePosition,
				// so mapped points lie on the tick line.
				switch (propScalePosition)
				{
					case ScalePosition.Right:
						screenPoint = new PointF(scaleRect.Right, scaleX);
						break;
					case ScalePosition.Left:
						screenPoint = new PointF(scaleRect.Left, scaleX);
						break;
					case ScalePosition.Bottom:
						screenPoint = new PointF(scaleX, scaleRect.Bottom);
						break;
					case ScalePosition.Top:
						screenPoint = new PointF(scaleX, scaleRect.Top);
						break;
				}
			}
			catch (System.Exception)
			{
			}

			return screenPoint;
		}

		//====================================================
		protected void PaintScale(PaintEventArgs e)
		{
			// At least two major ticks are needed because both step sizes divide by propMajorTicks
			// - 1.
			if (propMajorTicks < 2)
				return;

			SmoothingMode smoothMode = e.Graphics.SmoothingMode;
			e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

			try
			{
				// Example: extents 0 to 400, values 0 to 100 and 5 major ticks give 100 pixels and
				// 25 units per step; with 4 minor ticks each minor step is 100 / 5 = 20 pixels.
				float majorTickInterval = (float)(maxWorldExtent - minWorldExtent) / (propMajorTicks - 1.0f);
				double labelInterval = (double)(propScaleValueMax - propScaleValueMin) / (propMajorTicks - 1);

				//Minor ticks are calculated based on the spacing between major ticks
				float minorTickInterval = 0;
				if (propMinorTicks > 0)
					minorTickInterval = majorTickInterval / (propMinorTicks + 1.0f);

				// startTickPos keeps the first tick so the axis line can run from it to the last
				// major tick the loop reaches.
				PointF curMajorTickPos = GetFirstTickPosition();
				PointF startTickPos = curMajorTickPos;

				//Calculate label anchor position based on the scale position
				if (propScaleLabelsOn)
				{
					switch (propScalePosition)
					{
						case ScalePosition.Right:
							propScaleLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Right);
							break;
						case ScalePosition.Left:
							propScaleLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Left);
							break;
						case ScalePosition.Bottom:
							propScaleLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Bottom);
							break;
						case ScalePosition.Top:
							propScaleLabelProperties.AutoSetAlignment(TextPainter.LabelPosition.Top);
							break;
					}
				}

				for (int i = 0; i < propMajorTicks; i++)
				{
					//draw major tick
					DrawTick(e, curMajorTickPos, true);

					//Draw tick labels?
					if (propScaleLabelsOn)
					{
						// Each label value comes from ScaleValueMin plus i steps and is mapped to
						// a point on its own, apart from curMajorTickPos.
						double labelValue = ScaleValueMin + labelInterval * i;
						PointF labelPoint = GetLabelPoint(labelValue);

						//Get scale value
						string tText = GetScaleLabel(labelValue);

						//Draw the label at the position specified by the point
						propScaleLabelProperties.DrawString(e, tText, labelPoint);
					}

					// After the last major tick there are no minor ticks and no further step, so
					// curMajorTickPos ends on the last tick drawn.
					if (i < propMajorTicks - 1)
						DrawMinorTicks(e, curMajorTickPos, minorTickInterval);

					if (i < propMajorTicks - 1)
						curMajorTickPos = GetNextTickPosition(curMajorTickPos, majorTickInterval);
				}

				if (propTickScaleLineOn)
				{
					// Square caps extend the axis line past both end ticks by half the pen width;
					// the pen is disposed in finally even if drawing throws.
					Pen tickPen = new Pen(propTickLineProperties.Color, propTickLineProperties.Thickness);
					try
					{
						tickPen.DashStyle = propTickLineProperties.DashStyle;
						tickPen.EndCap = System.Drawing.Drawing2D.LineCap.Square;
						tickPen.StartCap = System.Drawing.Drawing2D.LineCap.Square;
						e.Graphics.DrawLine(tickPen, startTickPos, curMajorTickPos);
					}
					finally
					{
						if (tickPen != null)
							tickPen.Dispose();
					}
				}
			}
			catch (System.Exception)
			{
			}

			// Runs after the catch as well, so the caller's smoothing mode is restored even when
			// drawing fails.
			e.Graphics.SmoothingMode = smoothMode;
		}

		//---------------- Get location for a scale label ---------
		protected PointF GetLabelPoint(double labelValue)
		{
			// Starts from the tick point for the value and pushes it outward from the scale
			// rectangle by propScaleLabelOffset; a NaN point from an empty rectangle stays NaN.
			PointF labelPt = TransformValueToScreenPoint(labelValue);
			try
			{
				switch (propScalePosition)
				{
					case ScalePosition.Right:
						labelPt = new PointF(labelPt.X + propScaleLabelOffset, labelPt.Y);
						break;
					case ScalePosition.Left:
						labelPt = new PointF(labelPt.X - propScaleLabelOffset, labelPt.Y);
						break;
					case ScalePosition.Bottom:
						labelPt = new PointF(labelPt.X, labelPt.Y + propScaleLabelOffset);
						break;
					case ScalePosition.Top:
						labelPt = new PointF(labelPt.X, labelPt.Y - propScaleLabelOffset);
						break;
				}
			}
			catch (System.Exception)
			{
			}

			return labelPt;
		}

		//----- Draw partition of minor division between major tick -----
		protected void DrawMinorTicks(PaintEventArgs e, PointF pointMajorTick, float interval)
		{
			if (propMinorTicks < 1)
				return;

			//Draw the minor ticks between two major ticks
			try
			{
				PointF centerPt = pointMajorTick;

				// Minor ticks go from the major tick in the same direction GetNextTickPosition
				// steps, at interval times 1 through propMinorTicks. Example: interval 20 with 4
				// minor ticks places them 20, 40, 60 and 80 pixels on, short of the next major
				// tick at 100.
				for (int i = 1; i <= propMinorTicks; i++)
				{
					switch (propScalePosition)
					{
						case ScalePosition.Left:
						case ScalePosition.Right:
							if (propReverseScale)
								centerPt = new PointF(pointMajorTick.X, pointMajorTick.Y + interval * i);
							else
								centerPt = new PointF(pointMajorTick.X, pointMajorTick.Y - interval * i);
							break;
						case ScalePosition.Top:
						case ScalePosition.Bottom:
							if (propReverseScale)
								centerPt = new PointF(pointMajorTick.X - interval * i, pointMajorTick.Y);
							else
								centerPt = new PointF(pointMajorTick.X + interval * i, pointMajorTick.Y);
							break;
					}
					DrawTick(e, centerPt, false);
				}
			}
			catch (System.Exception)
			{
			}
		}

		//---------------- Draw a major or minor tick.---------
		protected void DrawTick(PaintEventArgs e, PointF point, bool isMajorTick)
		{
			try
			{
				// Minor ticks use half of propTickSize.
				float tickSize = propTickSize;
				if (!isMajorTick)
					tickSize /= 2;

				//P1 and P2 are two points on the scale, where we draw the tick lines.. 
				//We modify them according to the draw style
				PointF P1 = point;
				PointF P2 = point;
				//Modify p1 and p2 according to gauge placement, and tick drawing style
				ScalePosition tscalePos = propScalePosition;
				// On each side InsideAxis extends the tick from the edge into the scale rectangle,
				// OutsideAxis extends it away, and ThroughAxis centres it on the edge. Example: a
				// Right scale with tick size 10 and InsideAxis at X 100 draws from X 100 to X 90.
				switch (tscalePos)
				{
					case ScalePosition.Left:
						switch (propTickDrawStyle)
						{
							case TickDrawStyle.InsideAxis:
								P2 = new PointF(point.X + tickSize, point.Y);
								break;
							case TickDrawStyle.OutsideAxis:
								P2 = new PointF(point.X - tickSize, point.Y);
								break;
							case TickDrawStyle.ThroughAxis:
								P1 = new PointF(point.X - tickSize / 2, point.Y);
								P2 = new PointF(point.X + tickSize / 2, point.Y);
								break;
						}
						break;
					case ScalePosition.Right:
						switch (propTickDrawStyle)
						{
							case TickDrawStyle.InsideAxis:
								P2 = new PointF(point.X - tickSize, point.Y);
								break;
							case TickDrawStyle.OutsideAxis:
								P2 = new PointF(point.X + tickSize, point.Y);
								break;
							case TickDrawStyle.ThroughAxis:
								P1 = new PointF(point.X - tickSize / 2, point.Y);
								P2 = new PointF(point.X + tickSize / 2, point.Y);
								break;
						}
						break;
					case ScalePosition.Top:
						switch (propTickDrawStyle)
						{
							case TickDrawStyle.InsideAxis:
								P2 = new PointF(point.X, point.Y + tickSize);
								break;
							case TickDrawStyle.OutsideAxis:
								P2 = new PointF(point.X, point.Y - tickSize);
								break;
							case TickDrawStyle.ThroughAxis:
								P1 = new PointF(point.X, point.Y - tickSize / 2);
								P2 = new PointF(point.X, point.Y + tickSize / 2);
								break;
						}
						break;
					case ScalePosition.Bottom:
						switch (propTickDrawStyle)
						{
							case TickDrawStyle.InsideAxis:
								P2 = new PointF(point.X, point.Y - tickSize);
								break;
							case TickDrawStyle.OutsideAxis:
								P2 = new PointF(point.X, point.Y + tickSize);
								break;
							case TickDrawStyle.ThroughAxis:
								P1 = new PointF(point.X, point.Y - tickSize / 2);
								P2 = new PointF(point.X, point.Y + tickSize / 2);
								break;
						}
						break;
				}

				// P1 and P2 start equal to the point, so a style matching no case gives a
				// zero-length line.
				propTickLineProperties.PaintLine(e, P1, P2);
			}
			catch (System.Exception)
			{
			}
		}
		//---------------- find the position of a gauge point ---------
		protected virtual PointF GetFirstTickPosition()
		{
			// The first tick sits where ScaleValueMin maps in TransformValueToScreenPoint:
			// maxWorldExtent for non-reversed vertical and reversed horizontal scales,
			// minWorldExtent otherwise; an empty rectangle yields NaN.
			PointF tickPointInit = new PointF(float.NaN, float.NaN);

			if (scaleRect.Width <= 0 || scaleRect.Height <= 0)
				return tickPointInit;

			try
			{
				switch (propScalePosition)
				{
					case ScalePosition.Left:
						if (propReverseScale)
							tickPointInit = new PointF(scaleRect.Left, minWorldExtent);
						else
							tickPointInit = new PointF(scaleRect.Left, maxWorldExtent);
						break;
					case ScalePosition.Right:
						if (propReverseScale)
							tickPointInit = new PointF(scaleRect.Right, minWorldExtent);
						else
							tickPointInit = new PointF(scaleRect.Right, maxWorldExtent);
						break;
					case ScalePosition.Top:
						if (propReverseScale)
							tickPointInit = new PointF(maxWorldExtent, scaleRect.Top);
						else
							tickPointInit = new PointF(minWorldExtent, scaleRect.Top);
						break;
					case ScalePosition.Bottom:
						if (propReverseScale)
							tickPointInit = new PointF(maxWorldExtent, scaleRect.Bottom);
						else
							tickPointInit = new PointF(minWorldExtent, scaleRect.Bottom);
						break;
				}

			}
			catch (System.Exception)
			{
			}

			return tickPointInit;
		}
		//--------------- find the position of next tick on a gauge -------
		protected virtual PointF GetNextTickPosition(PointF curPosition, float interval)
		{
			// Vertical scales step toward smaller Y unless reversed, horizontal ones toward larger
			// X unless reversed; a position matching no case returns NaN.
			PointF nextPosition = new PointF(float.NaN, float.NaN);

			try
			{
				switch (propScalePosition)
				{
					case ScalePosition.Left:
					case ScalePosition.Right:
						if (propReverseScale)
							nextPosition = new PointF(curPosition.X, curPosition.Y + interval);
						else
							nextPosition = new PointF(curPosition.X, curPosition.Y - interval);
						break;

					case ScalePosition.Top:
					case ScalePosition.Bottom:
						if (propReverseScale)
							nextPosition = new PointF(curPosition.X - interval, curPosition.Y);
						else
							nextPosition = new PointF(curPosition.X + interval, curPosition.Y);
						break;
				}

			}
			catch (System.Exception)
			{
			}

			return nextPosition;
		}

		//--------------- Write private properties to Xml Node -------
		protected override void WriteDeviceToXmlNode(System.Xml.XmlDocument doc, TemplateWidgetFlags flags, System.Xml.XmlElement element)
		{
			try
			{

				base.WriteDeviceToXmlNode(doc, flags, element);

				// Each property is written only when XmlHelper.IgnoreDefaultValue does not allow
				// skipping it under these flags, and as ToString text that the reader parses back.
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "ScalePosition"))
				{
					XmlHelper.WriteElementString(doc, element, "scalePosition", this.ScalePosition.ToString());
				}
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "ScaleThickness"))
				{
					XmlHelper.WriteElementString(doc, element, "scaleThickness", this.ScaleThickness.ToString());
				}
				if (!XmlHelper.IgnoreDefaultValue(flags, this, "ReverseScale"))
				{
					XmlHelper.WriteElementString(doc, element, "reverseScale", this.ReverseScale.ToString());
				}

			}
			catch (System.Exception)
			{
			}
		}

		//--------------- Read private properties from Xml Node -------
		protected override void ReadDeviceFromXmlNode(System.Xml.XmlNode node, TemplateWidgetFlags flags)
		{
			try
			{

				base.ReadDeviceFromXmlNode(node, flags);

				// Enum.Parse ignores case here. Assigning through the properties raises
				// FireChangedEvent once per element read; a bad value throws, is swallowed, and
				// stops the elements after it from being read.
				if (XmlHelper.DoesElementExist(node, "scalePosition"))
					this.ScalePosition = (ScalePosition)Enum.Parse(typeof(ScalePosition), XmlHelper.ReadElementString(node, "scalePosition"), true);
				if (XmlHelper.DoesElementExist(node, "scaleThickness"))
					this.ScaleThickness = XmlHelper.ReadElementInt(node, "scaleThickness");
				if (XmlHelper.DoesElementExist(node, "reverseScale"))
					this.ReverseScale = XmlHelper.ReadElementBoolean(node, "reverseScale");

			}
			catch (System.Exception)
			{
			}
		}

		//------------------------ FillCondition --------------------
		public int AddFillCondition(IFillCondition fillCondition)
		{
			// Returns the list position, which is the index GetFillCondition and
			// RemoveFillCondition take; the same condition can be added more than once.
			int index = fillConditionList.Add(fillCondition);
			return index;
		}

		public void RemoveFillCondition(int index)
		{
			try
			{
				// Indexes past the end are ignored; a negative index makes RemoveAt throw and the
				// empty catch absorbs it.
				if (index < fillConditionList.Count)
					fillConditionList.RemoveAt(index);
			}
			catch
			{
			};
		}

		public void RemoveAllFillConditions()
		{
			fillConditionList.RemoveRange(0, fillConditionList.Count);
		}

		public IFillCondition GetFillCondition(int index)
		{
			// Out-of-range indexes give null instead of throwing.
			if (index >= 0 && index < fillConditionList.Count)
				return (IFillCondition)fillConditionList[index];
			else
				return null;
		}

		public int GetFillConditionCount()
		{
			if (fillConditionList != null)
				return fillConditionList.Count;
			else
				return 0;
		}

		//------------------------ FillCondition paint  --------------------
		internal void PaintFillConditions(PaintEventArgs e, Rectangle rect)
		{
			double tMinVal = double.NaN;
			double tMaxVal = double.NaN;

			// Conditions are painted in list order, so later ones cover earlier ones where bands
			// overlap.
			foreach (IFillCondition fc in fillConditionList)
			{
				tMinVal = double.NaN;
				tMaxVal = double.NaN;

				if (fc.IsVisible() && tMinVal != double.NaN && tMaxVal != double.NaN)
				{
					// fill the background of a scale
					PointF fillPosition = new PointF(0, 0);
					SizeF fillSize = new SizeF(0, 0);

					PointF tPt1 = PointF.Empty;
					PointF tPt2 = PointF.Empty;

					// Each band spans the whole rectangle across the scale and runs along it
					// between the screen points of MinValue and MaxValue.
					switch (this.ScalePosition)
					{
						case ScalePosition.Top:
						case ScalePosition.Bottom:
							tPt1 = TransformValueToScreenPoint(fc.MinValue());
							tPt2 = TransformValueToScreenPoint(fc.MaxValue());
							// Swapping keeps tPt1 at the smaller X, so the width stays positive
							// when a reversed scale puts larger values on the left.
							if (this.ReverseScale)
							{
								PointF tt = tPt2;
								tPt2 = tPt1;
								tPt1 = tt;
							}
							fillPosition = new PointF(tPt1.X, rect.Y);
							fillSize = new SizeF(tPt2.X - tPt1.X, rect.Height);
							break;
						case ScalePosition.Left:
						case ScalePosition.Right:
							tPt1 = TransformValueToScreenPoint(fc.MinValue());
							tPt2 = TransformValueToScreenPoint(fc.MaxValue());
							// Non-reversed vertical scales put larger values at smaller Y, so the
							// points are swapped to keep the height positive. Example: ratio 4,
							// extents 0 to 400, band 20 to 60 maps to Y 320 and 160; after the
							// swap the fill starts at Y 160 with height 160.
							if (!this.ReverseScale)
							{
								PointF tt = tPt2;
								tPt2 = tPt1;
								tPt1 = tt;
							}
							fillPosition = new PointF(rect.X, tPt1.Y);
							fillSize = new SizeF(rect.Width, tPt2.Y - tPt1.Y);
							break;
					}

					fc.BackgroundFill.FillRect(e, fillPosition, fillSize);
				}
			}
		}

	} // LinearScaleDevice
}
