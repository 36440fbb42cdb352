/*
 * Handles the chart wizard's events for quick layouts, templates, the auto-run setting, printing,
 * image export and closing, and holds helpers that copy style objects and refill the editing
 * controls. All of it works on the shared gsWizardChart.Chart and the IsDirty flag: most handlers
 * change the chart and then mark the wizard dirty, and the close handler reads that flag to decide
 * whether to prompt. Choosing a template reads an XML file from a directory stored in the
 * LocalMachine registry into the chart and applies series defaults. It then recalculates the
 * layout and finally reloads the style and General controls so they match the chart. Many handlers
 * swallow exceptions, so a failed registry, file, print or export step leaves things unchanged and
 * shows no message.
 */
using System ;
using System.Drawing ;
using System.ComponentModel ;
using System.Windows.Forms ;
using System.Data ;
using SolvoTro.IxsaVex.Charting ;
using System.Drawing.Printing ;
using System.Drawing.Imaging ;
using System.Resources ;
using Microsoft.Win32 ;
using System.Reflection ;
using System.IO ;
using System.Drawing.Text;
using System.Drawing.Design;

namespace SolvoTro.IxsaVex.Designer
{
	public partial class VBChartWizard :	SolvoTro.IxsaVex.Designer.WizardBaseChartDesigner
	{
		

		/// <summary>
		/// Maps the combo's layout name to a chart QuickLayoutType, and the names need not match:
		/// for example "LayoutGridLeftTitleTopLegendRight" applies
		/// LayoutGridTitleBottom_LegendRightTopAlign. Any name not listed changes no layout, but
		/// the layout is still recalculated and the wizard still marked dirty.
		/// </summary>
		private void cboQuickLayout_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// The switch compares the enum value's member name as text, so each case string must
			// match a QuickLayoutType member name exactly.
			switch(cboQuickLayout.SelectedQuickLayoutType.ToString())
			{
				case "None":
					gsWizardChart.Chart.QuickLayout(QuickLayoutType.LayoutNoLegend);
					break;
				case "LayoutGridLeftTitleTopLegendRight":
					gsWizardChart.Chart.QuickLayout(QuickLayoutType.LayoutGridTitleBottom_LegendRightTopAlign);
					break;
				case "LayoutGridMiddleTitleTopLegendBottom":
					gsWizardChart.Chart.QuickLayout(QuickLayoutType.LayoutGridTitleTop_LegendBottomCenterAlign);
					break;
			}
			gsWizardChart.Chart.RecalcLayout();
			SetIsDirty(true);
		}	

		/// <summary>
		/// Copies the chart's title texts, legend visibility and orientation, and chart type into
		/// the General tab controls. The template handler calls it after loading a file so these
		/// controls show the loaded values.
		/// </summary>
		private void LoadGeneral()
		{
			txtChartTitle.Text = gsWizardChart.Chart.ChartTitle.Text;

			// If reading the left or bottom grid title throws, the matching text box is blanked
			// and loading goes on with the remaining controls.
			try
			{
				txtLeftTitle.Text = gsWizardChart.Chart.GetGridLeftTitle().Text;
			}
			catch
			{
				txtLeftTitle.Text = "";
			}
			
			try
			{
				txtBottomTitle.Text = gsWizardChart.Chart.GetGridBottomTitle().Text;
			}
			catch
			{
				txtBottomTitle.Text = "";
			}
			
			chkLegendOn.Checked = gsWizardChart.Chart.Legend.IsVisible;
			chkLegendHorizontal.Checked = gsWizardChart.Chart.Legend.DisplayHorizontal;
			cboChartType.SelectedChartType = gsWizardChart.Chart.ChartType;

			// When the color list has been edited, the palette combo is forced to index 6;
			// otherwise its current selection is kept.
			if (CheckIsColorListDirty()) 
				cboColors.SelectedIndex = 6;//Custom Palette
		}

		/// <summary>
		/// Stores the checkbox state under the current user's key as the text "True" or "False".
		/// The key is opened for writing, or created when it does not exist. Any registry error is
		/// ignored, so the setting is simply not saved.
		/// </summary>
		private void chkAutoRun_CheckStateChanged(object sender, System.EventArgs e)
		{
			RegistryKey rk = Registry.CurrentUser;

			try 
			{
				RegistryKey key = rk.OpenSubKey(WIZARD_REGKEY_AUTORUN,true);
				if(key!=null)
					key.SetValue("AutoRun",chkAutoRun.Checked.ToString());
				else
				{
					key = rk.CreateSubKey(WIZARD_REGKEY_AUTORUN);
					key.SetValue("AutoRun",chkAutoRun.Checked.ToString());
				}
			}
			catch
			{
	
				return;
			}
		}


		/// <summary>
		/// Index 0 loads nothing. Any other item is treated as the name of an XML template in the
		/// registered template directory.
		/// </summary>
		private void cboTemplates_SelectedIndexChanged(object sender, System.EventArgs e)
		{ 
			try 
			{
				if(cboTemplates.SelectedIndex != 0)
				{
					
					RegistryKey rk = Registry.LocalMachine;
					// The key is opened for reading only. If it is missing or that throws, the outer
					// catch leaves the chart unchanged.
					RegistryKey key = rk.OpenSubKey(WIZARD_REGKEY_TEMPLATES);
					// The path is the directory value, "//", the item text and ".xml", normalized
					// by GetFullPath. For example, "C:\Templates" and "Default" give
					// "C:\Templates//Default.xml", which becomes "C:\Templates\Default.xml".
					string file = Path.GetFullPath(key.GetValue("templateDirectory") +"//"+ cboTemplates.SelectedItem.ToString()+".xml");
					// Every ignore flag is turned off and ClearAnnotations is set before the file
					// is read into the chart.
					TemplateFlags flags = new TemplateFlags();
					flags.SetAllIgnoreFlags(false);
					flags.ClearAnnotations=true;
					gsWizardChart.Chart.ReadChartProperties(file,flags);
					// The template's series defaults are pushed to every existing series before
					// the layout is recalculated.
					gsWizardChart.Chart.ApplySeriesDefaultsToAllSeries();
					gsWizardChart.Chart.RecalcLayout(); 
					// The controls are refreshed only after the chart has been loaded and laid
					// out, so they read the template's values rather than the old ones.
					ReLoadStyleControls();
					LoadGeneral();
				

					// Moves the palette combo to the template's palette unless the last item is
					// selected. If the selected item cannot be cast to PaletteType, the inner
					// catch ignores it and the palette combo is left as it was.
					try
					{
						if (cboColors.SelectedIndex != this.cboColors.Items.Count - 1
							&& (PaletteType)cboColors.SelectedItem !=
							gsWizardChart.Chart.SeriesDefaults.PaletteType)
						{
							this.cboColors.SelectedItem =
								gsWizardChart.Chart.SeriesDefaults.PaletteType;
						}
					}
					catch
					{
					}
					AddMarkerColorGridData();
						
				}
			} 
			catch
			{
	

			}

			// The wizard is marked dirty even when index 0 was chosen or the load failed.
			if(!IsDirty)
				this.IsDirty = true;
		
		}
		

		/// <summary>
		/// Shows a print dialog and, on OK, prints through PrintPageEventHandler. A wait cursor is
		/// shown meanwhile and the saved cursor is restored afterwards. Errors from the dialog or
		/// from printing are swallowed.
		/// </summary>
		private void pictureBoxPrint_Click(object sender, System.EventArgs e)
		{
			Cursor savedCursor = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;
			Graphics g = this.CreateGraphics();
			try
			{
				//show a print dialog box
				System.Drawing.Printing.PrintDocument printDoc = new System.Drawing.Printing.PrintDocument();
				printDoc.PrintPage += new PrintPageEventHandler(PrintPageEventHandler);
				PrintDialog printDialog1 = new PrintDialog();
				printDialog1.Document = printDoc;
				DialogResult result = printDialog1.ShowDialog();
				if (result == DialogResult.OK) 
				{
					printDoc.Print();
				}
			}
			catch(Exception)
			{

			}
			g.Dispose();
			Cursor.Current = savedCursor;
				
		}

		/// <summary>
		/// Asks for a file name and exports the chart in a format chosen from the extension. The
		/// previous cursor is restored whether or not the export succeeds.
		/// </summary>
		private void pictureBoxSaveImage_Click(object sender, System.EventArgs e)
		{
			Graphics gr = this.CreateGraphics();
			Cursor saveCursor = Cursor.Current;
			try
			{
				SaveFileDialog openFile = new SaveFileDialog();

				openFile.Filter = "Bitmap Files (*.bmp)|*.bmp|JPEG (*.jpg *.jpeg)|*.jpg;*.jpeg|GIF (*.gif)|*.gif" +
					"|TIFF (*.tif *.tiff)|*.tif;*.tiff|PNG (*.png)|*.png|EMF (*.emf)|*.emf|All Files (*.*)|*.*";
				openFile.RestoreDirectory = true;
				openFile.OverwritePrompt = true;
				DialogResult result = openFile.ShowDialog();
				if(result == DialogResult.OK)
				{
					Cursor.Current = Cursors.WaitCursor;
					string ext = Path.GetExtension(openFile.FileName);
					// Jpeg is the fallback. The match ignores case, so "chart.Png" becomes ".PNG"
					// and gives Png, while "chart.dat" or a name without an extension stays Jpeg.
					ImageFormat format = ImageFormat.Jpeg;
					if(ext != null)
					{
						switch(ext.ToUpper())
						{
							case ".JPEG":
							case ".JPG":
								format = ImageFormat.Jpeg;
								break;
							case ".PNG":
								format = ImageFormat.Png;
								break;
							case ".GIF":
								format = ImageFormat.Gif;
								break;
							case ".BMP":
								format = ImageFormat.Bmp;
								break;
							case ".EMF":
								format = ImageFormat.Emf;
								break;
							case ".TIFF":
							case ".TIF":
								format = ImageFormat.Tiff;	
								break;
							// ".WMF" is recognized even though the dialog filter does not offer
							// it; it only applies when the user types that extension.
							case ".WMF":
								format = ImageFormat.Wmf;
								break;
						}
					}
					// Export receives the form's Graphics together with the file name and format.
					// Any failure is swallowed, so no file and no message result.
					gsWizardChart.Chart.Export(gr,openFile.FileName,format);
				}
			}
			catch(Exception)
			{

			}

			gr.Dispose();
			Cursor.Current = saveCursor;
			
		}

		/// <summary>
		/// Draws the whole chart on a single page, and HasMorePages false ends the print job after
		/// that page.
		/// </summary>
		protected void PrintPageEventHandler(object obj, PrintPageEventArgs ev)
		{
			gsWizardChart.Chart.PrintChart(ev);
			ev.HasMorePages = false;
		}

		/// <summary>
		/// Copies each listed background property from the source onto the existing target object
		/// in place. The target keeps its identity, and properties not listed are left unchanged.
		/// </summary>
		private void ApplyBackground(Background TargetBackground, Background SourceBackground)
		{
			TargetBackground.BackgroundType = SourceBackground.BackgroundType;
			TargetBackground.Color = SourceBackground.Color;
			TargetBackground.GradientEndColor = SourceBackground.GradientEndColor;
			TargetBackground.GradientStartColor = SourceBackground.GradientStartColor;
			TargetBackground.GradientStyle = SourceBackground.GradientStyle;
			TargetBackground.ImageFile = SourceBackground.ImageFile;
			TargetBackground.PatternBackgroundColor = SourceBackground.PatternBackgroundColor;
			TargetBackground.PatternForegroundColor = SourceBackground.PatternForegroundColor;
			TargetBackground.PatternStyle = SourceBackground.PatternStyle;
			TargetBackground.Position = SourceBackground.Position;
			TargetBackground.Shade3DAmount = SourceBackground.Shade3DAmount;
			TargetBackground.TextureImageFile = SourceBackground.TextureImageFile;
			TargetBackground.Transparency = SourceBackground.Transparency;
			TargetBackground.TransparentColor = SourceBackground.TransparentColor;
		}

		/// <summary>
		/// Copies color, shadow, font, alignment, rotation, rendering, transparency and trimming
		/// from one text painter onto another in place.
		/// </summary>
		private void ApplyTextPainter(TextPainter TargetTextPainter, TextPainter SourceTextPainter)
		{
			TargetTextPainter.Color = SourceTextPainter.Color;
			TargetTextPainter.DrawShadow = SourceTextPainter.DrawShadow;
			TargetTextPainter.Font = SourceTextPainter.Font;
			TargetTextPainter.HorizontalAlignment = SourceTextPainter.HorizontalAlignment;
			TargetTextPainter.RotateAngle= SourceTextPainter.RotateAngle;
			TargetTextPainter.TextRenderingMode = SourceTextPainter.TextRenderingMode;
			TargetTextPainter.TextTransparency = SourceTextPainter.TextTransparency;
			TargetTextPainter.TextTrimmingMode = SourceTextPainter.TextTrimmingMode;
			TargetTextPainter.VerticalAlignment = SourceTextPainter.VerticalAlignment;
		}

		/// <summary>
		/// Copies the five line settings onto the target line in place.
		/// </summary>
		private void ApplyLine(Line TargetLine, Line SourceLine)
		{
			TargetLine.Color = SourceLine.Color;
			TargetLine.DashPattern = SourceLine.DashPattern;
			TargetLine.DashStyle  = SourceLine.DashStyle ;
			TargetLine.Thickness = SourceLine.Thickness;
			TargetLine.Transparency = SourceLine.Transparency;
		}

		/// <summary>
		/// Copies a symbol by reusing ApplyBackground for its fill and ApplyLine for its outline,
		/// then copying the remaining scalar settings.
		/// </summary>
		private void ApplySymbol(Symbol TargetSymbol, Symbol SourceSymbol)
		{
			//Background
			ApplyBackground(TargetSymbol.Background,SourceSymbol.Background);
			
			TargetSymbol.Center = SourceSymbol.Center;
			TargetSymbol.LineThickness = SourceSymbol.LineThickness;
			//Outline
			ApplyLine(TargetSymbol.Outline,SourceSymbol.Outline);
			TargetSymbol.OutlineEnabled = SourceSymbol.OutlineEnabled;
			TargetSymbol.Pattern = SourceSymbol.Pattern;
			TargetSymbol.PatternColor = SourceSymbol.PatternColor;
			TargetSymbol.Shape = SourceSymbol.Shape;
			TargetSymbol.Size = SourceSymbol.Size;
			TargetSymbol.Type=SourceSymbol.Type;
		}

		/// <summary>
		/// Copies every listed border, shadow, edge and texture setting from the source border onto
		/// the target in place.
		/// </summary>
		private void ApplyBorder(Border TargetBackground, Border SourceBackground)
		{
			TargetBackground.BorderType = SourceBackground.BorderType;
			TargetBackground.DropShadowColor=SourceBackground.DropShadowColor;
			TargetBackground.EdgeEffectType  = SourceBackground.EdgeEffectType ;
			TargetBackground.FadedEdgeColor =SourceBackground.FadedEdgeColor;
			TargetBackground.FadedEdgeDistance =SourceBackground.FadedEdgeDistance;
			TargetBackground.GradientDropShadowColor = SourceBackground.GradientDropShadowColor;
			TargetBackground.GradientShadowDistance  = SourceBackground.GradientShadowDistance ;
			TargetBackground.RaisedLoweredColor = SourceBackground.RaisedLoweredColor;
			TargetBackground.RaisedLoweredEdgeAmount = SourceBackground.RaisedLoweredEdgeAmount;
			TargetBackground.RaisedLoweredTransparency =SourceBackground.RaisedLoweredTransparency;
			TargetBackground.ShadowDistance = SourceBackground.ShadowDistance;
			TargetBackground.ShadowTransparency  = SourceBackground.ShadowTransparency ;
			TargetBackground.SimpleColor = SourceBackground.SimpleColor;
			TargetBackground.SimpleTransparency = SourceBackground.SimpleTransparency;
			TargetBackground.SimpleWidth  = SourceBackground.SimpleWidth ;
			TargetBackground.TextureImageFile = SourceBackground.TextureImageFile;
			TargetBackground.TextureWidth = SourceBackground.TextureWidth;
		}

		/// <summary>
		/// Replaces the target's colors with the source's colors in the same index order. For
		/// example, a source of three colors leaves the target holding exactly those three.
		/// </summary>
		private void ApplyMarkerColorList(ColorList TargetColorList, ColorList SourceColorList)
		{
			TargetColorList.Clear();

			for (int i=0; i<SourceColorList.Count; i++)
			{
				TargetColorList.Add(SourceColorList.GetColor(i));
			}
		}

		/// <summary>
		/// Copies series default settings only. Existing series are not updated until
		/// ApplySeriesDefaultsToAllSeries is called.
		/// </summary>
		private void ApplySeriesDefaults(SeriesDefaults TargetSeriesDefaults, SeriesDefaults SourceSeriesDefaults)
		{
			TargetSeriesDefaults.GradientStyle = SourceSeriesDefaults.GradientStyle;
			TargetSeriesDefaults.LinesOn = SourceSeriesDefaults.LinesOn;
			TargetSeriesDefaults.MarkerFillType  = SourceSeriesDefaults.MarkerFillType ;
			TargetSeriesDefaults.MarkerLineThickness = SourceSeriesDefaults.MarkerLineThickness;
			TargetSeriesDefaults.MarkerOutlineEnabled = SourceSeriesDefaults.MarkerOutlineEnabled;
			TargetSeriesDefaults.MarkerOutlineThickness = SourceSeriesDefaults.MarkerOutlineThickness;
			TargetSeriesDefaults.PaletteType = SourceSeriesDefaults.PaletteType;
			TargetSeriesDefaults.PatternStyle = SourceSeriesDefaults.PatternStyle;
			TargetSeriesDefaults.SeriesDefaultsEnabled = SourceSeriesDefaults.SeriesDefaultsEnabled;
			TargetSeriesDefaults.SticksOn = SourceSeriesDefaults.SticksOn;
			TargetSeriesDefaults.SymbolLineThickness = SourceSeriesDefaults.SymbolLineThickness;
			TargetSeriesDefaults.SymbolSize = SourceSeriesDefaults.SymbolSize;
			TargetSeriesDefaults.SymbolsOn = SourceSeriesDefaults.SymbolsOn;
			TargetSeriesDefaults.SymbolType = SourceSeriesDefaults.SymbolType;
		}

		private void IxsaVexWizard_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{

		}

		
		
		/// <summary>
		/// Run as an application, the wizard closes at once with no prompt and no DialogResult set.
		/// Otherwise, a dirty wizard asks Yes/No/Cancel: Yes restores immutable properties, saves
		/// settings and returns OK; No returns Cancel; Cancel leaves the form open. A clean wizard
		/// returns Cancel.
		/// </summary>
		private void pictureBoxClose_Click(object sender, System.EventArgs e)
		{
			if(IsWizardAsApplication)
			{
				this.Close();
				return;
			}

			if(IsDirty)
			{
				DialogResult result = MessageBox.Show(resourceManager.GetString("CloseDialog_Message_Text"),
					resourceManager.GetString("CloseDialog_Message_Text"), MessageBoxButtons.YesNoCancel);

				if (result == DialogResult.Yes)
				{
					this.RestoreImmutableProperties();
					this.SaveSettings();
					this.DialogResult = DialogResult.OK;
					this.Close();
				}
				else if(result == DialogResult.No)
				{
					this.DialogResult = DialogResult.Cancel;
					this.Close();
				}			
			}
			else
			{
				this.DialogResult = DialogResult.Cancel;
				this.Close();
			}
		}

		/// <summary>
		/// Draws an embedded GIF stretched over the panel's client area. If the manifest resource
		/// name is not found, the stream is null and nothing is drawn.
		/// </summary>
		private void panelTabControlSmall_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			string resourceName = "WizardImages.BG-chart-small.GIF";
			Stream st = Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName);

			Bitmap bm = null;
			
			if(st != null)
			{
				bm = new Bitmap(st);
				e.Graphics.DrawImage(bm,((Panel)sender).ClientRectangle);
			}
		}

		private void InitComponents()
		{



		}


		private void FillQuickLayout()
		{

		}

		private void SetIsDirty(bool value)
		{
			IsDirty = value;
		}

		/// <summary>
		/// On a default load, selects the first palette entry and sets the Fresh palette, then
		/// selects the "Default" template and loads it. Otherwise, it maps the chart's palette to
		/// combo indexes 0 to 5, with any other palette or an edited color list giving 6, and moves
		/// the template combo to index 0. Errors in either part are ignored independently.
		/// </summary>
		private void ApplyDefaultTemplateAndColorScheme()
		{
			//color scheme
			try
			{
				if(DefaultLoad) 
				{
					cboColors.SelectedIndex = 0;
					gsWizardChart.Chart.SeriesDefaults.PaletteType = PaletteType.Fresh;
					gsWizardChart.Chart.RecalcLayout();
				}
				else
				{
					if(!CheckIsColorListDirty())
					{
				
						switch(gsWizardChart.Chart.SeriesDefaults.PaletteType)
						{
							case PaletteType.Fresh:
								cboColors.SelectedIndex = 0;
								break;
							case PaletteType.SandyBeach:
								cboColors.SelectedIndex = 1;
								break;
							case PaletteType.Meadows:
								cboColors.SelectedIndex = 2;
								break;
							case PaletteType.BandedAutumn:
								cboColors.SelectedIndex = 3;
								break;
							case PaletteType.Valencia:
								cboColors.SelectedIndex = 4;
								break;
							case PaletteType.Oasis:
								cboColors.SelectedIndex = 5;
								break;
							default:
								cboColors.SelectedIndex = 6;//default is custom color palette
								break;

						}
					}
					else
					{
						cboColors.SelectedIndex = 6;//custom color palette
					}
				}
			}
			catch{}

			//template
			try 
			{
				if(DefaultLoad)
				{
					// If no item is named "Default", the selection stays as it was. If nothing is
					// selected, SelectedItem.ToString throws and the catch skips the template
					// load.
					for(int i = 0 ; i < cboTemplates.Items.Count; i ++)
					{
						if(cboTemplates.Items[i].ToString()=="Default") 
						{
							cboTemplates.SelectedIndex = i;
							break;
						}
					}

					if(cboTemplates.SelectedItem.ToString() != "None" )
					{
					
						RegistryKey rk = Registry.LocalMachine;
						RegistryKey key = rk.OpenSubKey(WIZARD_REGKEY_TEMPLATES);
						// Builds the template path the same way as the template combo handler and
						// reads it with the same flags.
						string file = Path.GetFullPath(key.GetValue("templateDirectory") +"//"+ cboTemplates.SelectedItem.ToString()+".xml");
						TemplateFlags flags = new TemplateFlags();
						flags.SetAllIgnoreFlags(false);
						flags.ClearAnnotations=true;
						gsWizardChart.Chart.ReadChartProperties(file,flags);
						gsWizardChart.Chart.ApplySeriesDefaultsToAllSeries();
					}
				}
				else
				{
					cboTemplates.SelectedIndex = 0;
				}
			}
			catch{}
		}

		/// <summary>
		/// Binds each style control to the chart under a string key naming the part it edits, so
		/// every control re-reads its values from the chart.
		/// </summary>
		private void ReLoadStyleControls()
		{
			backgroundAxisCtrl.SetControlProperties("AxisBackground", gsWizardChart.Chart);
			backgroundPageCtrl.SetControlProperties("PageBackground", gsWizardChart.Chart);
			backgroundGridCtrl.SetControlProperties("GridBackground", gsWizardChart.Chart);
			backgroundLegendCtrl.SetControlProperties("LegendBackground", gsWizardChart.Chart);
			backgroundTitleCtrl.SetControlProperties("TitleBackground", gsWizardChart.Chart);
			backgroundAnnotationsCtrl.SetControlProperties("AnnotationsBackground", gsWizardChart.Chart);
			borderPageCtrl.SetControlProperties("PageBorder", gsWizardChart.Chart);
			borderGridCtrl.SetControlProperties("GridBorder", gsWizardChart.Chart);
			borderLegendCtrl.SetControlProperties("LegendBorder", gsWizardChart.Chart);
			borderChartTitleCtrl.SetControlProperties("TitleBorder", gsWizardChart.Chart);
			borderAnnotationsCtrl.SetControlProperties("AnnotationsBorder", gsWizardChart.Chart);
			textFormatStyleChartTitle.SetControlProperties("ChartTitle", gsWizardChart.Chart);
			textFormatStyleBottomTitle.SetControlProperties("BottomTitle", gsWizardChart.Chart);
			textFormatStyleLeftTitle.SetControlProperties("LeftTitle", gsWizardChart.Chart);
			textFormatAnnotationsCtrl.SetControlProperties("AnnotationsTextFormat", gsWizardChart.Chart);
			textFormatLegendCtrl.SetControlProperties("LegendTextFormat", gsWizardChart.Chart);
		}

		/// <summary>
		/// Gives the panels on each tab, and the three annotation style controls, the same fixed
		/// color.
		/// </summary>
		private void SetControlsBackgroundForOldVersion()
		{
			panelLegendsLegend.BackColor = Color.FromArgb(86,148,238);
			panelLegendBackground.BackColor = Color.FromArgb(86,148,238);
			panelLegendBorder.BackColor = Color.FromArgb(86,148,238);
			panelLegendTextFormat.BackColor = Color.FromArgb(86,148,238);
			panelMarkerDataSeries.BackColor = Color.FromArgb(86,148,238);
			panelMarkerColorList.BackColor = Color.FromArgb(86,148,238);
			panelMarkersMarker.BackColor = Color.FromArgb(86,148,238);
			panelMarkersSymbol.BackColor = Color.FromArgb(86,148,238);
			panelAnnotationAnnotation.BackColor = Color.FromArgb(86,148,238);
			panelAnnotationsBackground.BackColor = Color.FromArgb(86,148,238);
			panelAnnotationsBorder.BackColor = Color.FromArgb(86,148,238);
			panelAnnotationsTextFormat.BackColor = Color.FromArgb(86,148,238);

			backgroundAnnotationsCtrl.BackColor = Color.FromArgb(86,148,238);
			borderAnnotationsCtrl.BackColor = Color.FromArgb(86,148,238);
			textFormatAnnotationsCtrl.BackColor = Color.FromArgb(86,148,238);

			panelXAxis.BackColor = Color.FromArgb(86,148,238);
			panelYAxis.BackColor = Color.FromArgb(86,148,238);
			panelZAxis.BackColor = Color.FromArgb(86,148,238);

			panelAxisClipping.BackColor = Color.FromArgb(86,148,238);
			panelXAxisTextFormat.BackColor = Color.FromArgb(86,148,238);
			panelYAxisTextFormat.BackColor = Color.FromArgb(86,148,238);
			panelZAxisTextFormat.BackColor = Color.FromArgb(86,148,238);
			panelAxisMargins.BackColor = Color.FromArgb(86,148,238);
			panelAxisPolarAngular.BackColor = Color.FromArgb(86,148,238);
			panelAxisPolarRadial.BackColor = Color.FromArgb(86,148,238);
			panelAngularTextFormat.BackColor = Color.FromArgb(86,148,238);
			panelRadialTextFormat.BackColor = Color.FromArgb(86,148,238);


			panelGeneralTab.BackColor = Color.FromArgb(86,148,238);
			panel3DTab.BackColor = Color.FromArgb(86,148,238);


		}

		/// <summary>
		/// Only for Pie and Pie3D charts, resets every series drawing to its default properties by
		/// position. The counter follows list order, so the first series gets index 0 and the third
		/// gets index 2. Other chart types are untouched.
		/// </summary>
		private void RefreshPieCharts()
		{
			if (gsWizardChart.Chart.ChartType == ChartType.Pie ||
				gsWizardChart.Chart.ChartType ==  ChartType.Pie3D)
			{
				int i = 0;
				foreach (SeriesDrawing sd in 
					gsWizardChart.Chart.SeriesDrawingList)
				{
					gsWizardChart.Chart.SeriesDefaults.SetDefaultSeriesDrawingProperties
						(sd,i,gsWizardChart.Chart.ChartType);
					i++;
				}
			}	
		}

		
		
		/// <summary>
		/// Each combo is cleared before being filled, so repeated calls do not duplicate the enum
		/// entries.
		/// </summary>
		private void InitAxis()
		{
			//Axis
			comboBoxPieAxisDirection.Items.Clear();
			comboBoxPieAxisDirection.Items.AddRange(new object[] {
																	 RotationDirection.Clockwise,
																	 RotationDirection.Anticlockwise});
			comboBoxPieAxisStartPosition.Items.Clear();
			comboBoxPieAxisStartPosition.Items.AddRange(new object[] {
																		 PolarAxisPositionType.Bottom,
																		 PolarAxisPositionType.Left,
																		 PolarAxisPositionType.Right,
																		 PolarAxisPositionType.Top});
			comboBoxPieAxisLabelLocation.Items.Clear();
			comboBoxPieAxisLabelLocation.Items.AddRange(new object[] {
																		 PieLabelLocation.Outside,
																		 PieLabelLocation.Horizontal,
																		 PieLabelLocation.Tangential});
			cboAxisPolarRadialAxisPosition.Items.Clear();
			cboAxisPolarRadialAxisPosition.Items.AddRange(new object[] {
																		   PolarAxisPositionType.Bottom,
																		   PolarAxisPositionType.Left,
																		   PolarAxisPositionType.Right,
																		   PolarAxisPositionType.Top});
			cboAxisPolarAngularStartPosition.Items.Clear();
			cboAxisPolarAngularStartPosition.Items.AddRange(new object[] {
																			 PolarAxisPositionType.Bottom,
																			 PolarAxisPositionType.Left,
																			 PolarAxisPositionType.Right,
																			 PolarAxisPositionType.Top});
			cboAxisRadarRotationDirection.Items.Clear();
			cboAxisRadarRotationDirection.Items.AddRange(new object[] {
																		  RotationDirection.Clockwise,
																		  RotationDirection.Anticlockwise});

						
			// Snapshots the four grid clipping flags into fields. Later changes to the chart are
			// not reflected in these fields until this method runs again.
			isRightClip = gsWizardChart.Chart.Grid.ClipToRightMargin;
			isBottomClip = gsWizardChart.Chart.Grid.ClipToBottomMargin;
			isLeftClip = gsWizardChart.Chart.Grid.ClipToLeftMargin;
			isTopClip = gsWizardChart.Chart.Grid.ClipToTopMargin;
		}
	}
}
