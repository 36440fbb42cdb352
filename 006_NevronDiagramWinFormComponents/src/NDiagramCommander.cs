using System;
using Nevron.Dom;
using Nevron.Reflection;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// NDiagramCommander is a class that holds the engine that manages the diagram commands. 
	/// This class should be referenced only in the base Form of your Application and several other user interface objects that have to use the Diagram Commands. 
	/// Note that it is better to create a component in your project that has the same functionality if you have to use this class outside the Base Form, since NDiagramCommander is not a serializable class. 
	/// This class does not have single UI representation and may represent a whole menu manager or several buttons on a toolbar depending on the user interface of the diagram application.
	/// </summary>
	public class NDiagramCommander : INReferenceHolder, INReferenceProvider
	{
	#region Constructors

		/// <summary>
		/// Default NDiagramCommander constructor.
		/// </summary>
		public NDiagramCommander ()
		{
			// create the commands
			 m_Commands = new NDiagramCommandCollection ();
			
			// The collection is bound to this commander before any command is added, so each added
			// command can resolve references through it.
			m_Commands.UpdateReferences (this);

			// creating all predefined diagram commands

			// begin file menu
			m_Commands.Add (new NNewDrawingCommand ());
			// Commands are registered in menu order: file, edit, view, tools, layout, modify,
			// format, help, library, and finally the submenu commands.
			m_Commands.Add (new NOpenDrawingCommand ());
			m_Commands.Add (new NSaveDrawingCommand ()); 
			m_Commands.Add (new NImageExportCommand ()); 
			m_Commands.Add (new NPrintPreviewCommand ()); 
			m_Commands.Add (new NPrintCommand ()); 
			m_Commands.Add (new NPageSetupCommand ()); 
			m_Commands.Add (new NExitCommand ()); 
			// end file menu

			// begin edit menu
			m_Commands.Add (new NCutCommand ());			
			m_Commands.Add (new NCopyCommand ());			
			m_Commands.Add (new NPasteCommand ());			
			m_Commands.Add (new NDeleteCommand ());			
			m_Commands.Add (new NUndoCommand ());			
			m_Commands.Add (new NRedoCommand ());			
			m_Commands.Add (new NSelectAllCommand ());
			m_Commands.Add (new NSelectAll1DShapesCommand ());
			m_Commands.Add (new NSelectAll2DShapesCommand ());
			// end edit menu
			
			// begin view menu
			m_Commands.Add (new NToggleGridCommand ());
			m_Commands.Add (new NToggleRulersCommand ());
			m_Commands.Add (new NToggleGuidelinesCommand ());
			m_Commands.Add (new NTogglePortsCommand ());
			m_Commands.Add (new NToggleShadowsCommand ());
			m_Commands.Add (new NToggleArrowheadsCommand ());
			m_Commands.Add (new NToggleStatusbarCommand ());
			m_Commands.Add (new NTogglePropertyBrowserCommand ());
			m_Commands.Add (new NToggleLibraryBrowserCommand ());
			m_Commands.Add (new NTogglePanAndZoomCommand ());
			m_Commands.Add (new NSetGridStyleToMajorLinesCommand ());
			m_Commands.Add (new NSetGridStyleToMajorMinorLinesCommand ());
			m_Commands.Add (new NSetGridStyleToMajorDotsCommand ());
			m_Commands.Add (new NSetGridStyleToInterlacedCommand ());
			m_Commands.Add (new NSetGridStyleToInterlacedHorizontallyCommand ());
			m_Commands.Add (new NSetGridStyleToInterlacedVerticallyCommand ());
			m_Commands.Add (new NChangeGridStyleCommand ()); 
			m_Commands.Add (new NSetViewLayoutToNormalCommand ());
			m_Commands.Add (new NSetViewLayoutToFitCommand ());
			m_Commands.Add (new NSetViewLayoutToStretchCommand ());
			m_Commands.Add (new NSetViewLayoutToStretchToWidthCommand ());
			m_Commands.Add (new NSetViewLayoutToStretchToHeightCommand ());
			m_Commands.Add (new NChangeViewLayoutCommand ()); 
			// end view menu

			// begin tools menu
			m_Commands.Add (new NToggleSnapToGridCommand ());
			m_Commands.Add (new NToggleSnapToRulersCommand ());
			m_Commands.Add (new NToggleSnapToGuidelinesCommand ());
			m_Commands.Add (new NToggleSnapRotationCommand ());
			m_Commands.Add (new NZoomInCommand ());
			m_Commands.Add (new NZoomOutCommand ());
			m_Commands.Add (new NZoomPercentCommand ()); 
			m_Commands.Add (new NInsertTemplateCommand ()); 
			m_Commands.Add (new NEnablePointerToolCommand ());
			m_Commands.Add (new NEnableCreateRectangleToolCommand ());
			m_Commands.Add (new NEnableCreateEllipseToolCommand ());
			m_Commands.Add (new NEnableCreateLineToolCommand ());
			m_Commands.Add (new NEnableCreateEllipticalArcToolCommand ());
			m_Commands.Add (new NEnableCreateCircularArcToolCommand ());
			m_Commands.Add (new NEnableCreatePolylineToolCommand ());
			m_Commands.Add (new NEnableCreatePolygonToolCommand ());
			m_Commands.Add (new NEnableCreateCurveToolCommand ());
			m_Commands.Add (new NEnableCreateClosedCurveToolCommand ());
			m_Commands.Add (new NEnableCreateBezierCurveToolCommand ());
			m_Commands.Add (new NEnableCreateTextToolCommand ());
			m_Commands.Add (new NEnablePanToolCommand ());
			m_Commands.Add (new NSetNewConnectorToLineCommand ()); 
			m_Commands.Add (new NSetNewConnectorToBezierCommand ());
			m_Commands.Add (new NSetNewConnectorToSingleArrowCommand ());
			m_Commands.Add (new NSetNewConnectorToDoubleArrowCommand ());
			m_Commands.Add (new NSetNewConnectorToStep2FirstVerticalCommand ());
			m_Commands.Add (new NSetNewConnectorToStep2FirstHorizontalCommand ());
			m_Commands.Add (new NSetNewConnectorToStep3FirstVerticalCommand ());
			m_Commands.Add (new NSetNewConnectorToStep3FirstHorizontalCommand ());
			m_Commands.Add (new NSetNewConnectorToDynamicHVCommand ());
			m_Commands.Add (new NSetNewConnectorToDynamicPolylineCommand ()); 
			m_Commands.Add (new NSetNewConnectorToDynamicCurveCommand ()); 
			m_Commands.Add (new NEnableCreateConnectorCommand ());
			m_Commands.Add (new NCustomizeCommand ()); 
			m_Commands.Add (new NOptionsCommand ());
			// end tools menu

			// begin layout menu
			m_Commands.Add (new NAlignToGridCommand ());
			m_Commands.Add (new NSizeToGridCommand ()); 
			m_Commands.Add (new NAlignLeftsCommand ());
			m_Commands.Add (new NAlignCentersCommand ());
			m_Commands.Add (new NAlignRightsCommand ());
			m_Commands.Add (new NAlignTopsCommand ());
			m_Commands.Add (new NAlignMiddlesCommand ());
			m_Commands.Add (new NAlignBottomsCommand ());
			m_Commands.Add (new NMakeSameWidthCommand ());
			m_Commands.Add (new NMakeSameHeightCommand ());
			m_Commands.Add (new NMakeSameSizeCommand ());
			m_Commands.Add (new NMakeHorizontalSpacingEqualCommand ());
			m_Commands.Add (new NIncreaseHorizontalSpacingCommand ());
			m_Commands.Add (new NDecreaseHorizontalSpacingCommand ());
			m_Commands.Add (new NRemoveHorizontalSpacingCommand ());
			m_Commands.Add (new NMakeVerticalSpacingEqualCommand ());
			m_Commands.Add (new NIncreaseVerticalSpacingCommand ());
			m_Commands.Add (new NDecreaseVerticalSpacingCommand ());
			m_Commands.Add (new NRemoveVerticalSpacingCommand ());
			m_Commands.Add (new NCenterInDocumentHorizontallyCommand ());
			m_Commands.Add (new NCenterInDocumentVerticallyCommand ());
			m_Commands.Add (new NShowTreeLayoutDialogCommand ());
			m_Commands.Add (new NShowForceDirectedLayoutDialogCommand ());
			m_Commands.Add (new NShowTableLayoutDialogCommand ());
			// end layout menu

			// begin modify menu
			m_Commands.Add (new NFlipHorizontalCommand ());
			m_Commands.Add (new NFlipVerticalCommand ());
			m_Commands.Add (new NRotateLeftCommand ());
			m_Commands.Add (new NRotateRightCommand ());
			m_Commands.Add (new NBringToFrontCommand ());
			m_Commands.Add (new NSendToBackCommand ());
			m_Commands.Add (new NBringForwardCommand ());
			m_Commands.Add (new NSendBackwardCommand ());
			m_Commands.Add (new NGroupCommand ());
			m_Commands.Add (new NUngroupCommand ());
			m_Commands.Add (new NComposeCommand ());
			m_Commands.Add (new NDecomposeCommand ());
			m_Commands.Add (new NNudgeLeftCommand ());
			m_Commands.Add (new NNudgeRightCommand ());
			m_Commands.Add (new NNudgeTopCommand ());
			m_Commands.Add (new NNudgeBottomCommand ());
			m_Commands.Add (new NRerouteCommand ());
			m_Commands.Add (new NReflexCommand ());
			m_Commands.Add (new NReverseCommand ());
			m_Commands.Add (new NUpdateModelBoundsCommand ());
			// end modify menu

			// begin format menu
			m_Commands.Add (new NChangeFillStyleCommand ());
			m_Commands.Add (new NChangeStrokeStyleCommand ());
			m_Commands.Add (new NChangeShadowStyleCommand ());
			m_Commands.Add (new NChangeTextStyleCommand ());
			m_Commands.Add (new NChangeStartArrowheadStyleCommand ());
			m_Commands.Add (new NChangeEndArrowheadStyleCommand ());
			m_Commands.Add (new NChangeBridgeStyleCommand ());
			m_Commands.Add (new NChangeInteractivityStyleCommand ());
			m_Commands.Add (new NChangeProtectionCommand ());
			m_Commands.Add (new NChangeInteractionStyleCommand ());
			m_Commands.Add (new NMakeBoldTextCommand ());
			m_Commands.Add (new NMakeItalicTextCommand ());
			m_Commands.Add (new NMakeUnderlineTextCommand ());
			m_Commands.Add (new NAlignTextLeftCommand ());
			m_Commands.Add (new NAlignTextCenterCommand ());
			m_Commands.Add (new NAlignTextRightCommand ());
			m_Commands.Add (new NAlignTextTopCommand ());
			m_Commands.Add (new NAlignTextMiddleCommand ());
			m_Commands.Add (new NAlignTextBottomCommand ());
			m_Commands.Add (new NDocumentBackgroundCommand ());
			m_Commands.Add (new NDocumentLayersCommand ());
			m_Commands.Add (new NDocumentStyleSheetsCommand ());
			// end format menu

			// begin help menu
			m_Commands.Add (new NAboutCommand ());
			// end help menu

			// begin library menu
			m_Commands.Add (new NNewLibraryCommand ());
			m_Commands.Add (new NOpenLibraryCommand ());
			m_Commands.Add (new NSaveLibraryCommand ()); 
			m_Commands.Add (new NCloseLibraryCommand ()); 
			m_Commands.Add (new NLibraryViewStyleIconsAndDetailsCommand ());
			m_Commands.Add (new NLibraryViewStyleIconsAndNamesCommand ());
			m_Commands.Add (new NLibraryViewStyleIconsOnlyCommand ());
			m_Commands.Add (new NLibraryViewStyleListCommand ());
			m_Commands.Add (new NLibraryViewStyleThumbnailsCommand ());
			// end library menu

			// begin submenu commands
			m_Commands.Add (new NSubmenuGroupingCommand ());
			m_Commands.Add (new NSubmenuCompositionCommand ());
			m_Commands.Add (new NSubmenuOrderCommand ());
			m_Commands.Add (new NSubmenuRotateOrFlipCommand ());
			m_Commands.Add (new NSubmenuAlignCommand ());
			m_Commands.Add (new NSubmenuSizeCommand ());
			m_Commands.Add (new NSubmenuSpacingCommand ());
			m_Commands.Add (new NSubmenuNudgeCommand ());
			m_Commands.Add (new NSubmenuCenterCommand ());
			m_Commands.Add (new NSubmenuOperationsCommand ());
			// end submenu commands
		}

	#endregion

	#region Properties

		/// <summary>
		/// The DelegateExit is invoked when the exit command is executed. 
		/// If a BaseForm is used, these properties are set internally.
		/// </summary>
		[System.ComponentModel.Browsable (false)]
		[System.ComponentModel.DesignerSerializationVisibility (System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public SimpleMethod DelegateExit
		{
			set
			{
				m_DelegateExit = value;
			}
			get
			{
				return m_DelegateExit;
			}
		}
		/// <summary>
		/// The DelegateShowCustomizeDialog is invoked when the command for showing the diagram commands customize dialog is executed. 
		/// If a Base Form is used, these properties are set internally. 
		/// </summary>
		[System.ComponentModel.Browsable (false)]
		[System.ComponentModel.DesignerSerializationVisibility (System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public SimpleMethod DelegateShowCustomizeDialog
		{
			set
			{
				m_DelegateShowCustomizeDialog = value;
			}
			get
			{
				return m_DelegateShowCustomizeDialog;
			}
		}

	#endregion

	#region Public Methods

		/// <summary>
		/// Updates the references that this NDiagramCommander holds.
		/// </summary>
		/// <param name="provider">New reference provider for this object</param>
		public virtual void UpdateReferences (INReferenceProvider provider)
		{
			// The provider is stored even when null, so later property setters that pass
			// m_Provider back in keep the same provider.
			m_Provider = provider;
			
			// The command bars manager is re-queried on every call, so it follows a provider
			// change and is cleared when the provider is null.
			if (provider != null)
				m_CommandBarsManager = provider.ProvideReference (typeof (NDiagramCommandBarsManager)) as NDiagramCommandBarsManager;
			else
				m_CommandBarsManager = null;
				
			// Every reference change is pushed down to the commands. m_Commands can be null only
			// when the Commands setter was given null.
			if (m_Commands != null)
				m_Commands.UpdateReferences (this);
		}
		/// <summary>
		/// Creates all non serialized member variables of this NDiagramCommander.
		/// </summary>
		public virtual void CreateNonSerializedObjects ()
		{
			NReflector.CreateNonSerializedObjects (this);
		}
		/// <summary>
		/// Gets the reference provider of this NDiagramCommander. 
		/// NDiagramCommander doesn't expose its reference provider.
		/// </summary>
		/// <returns>Null</returns>
		public virtual INReferenceProvider GetReferenceProvider ()
		{
			// Returning null keeps callers from walking past the commander to its provider;
			// lookups go through ProvideReference instead.
			return null;
		}

		/// <summary>
		/// Provides the references that this NDiagramCommander holds: itself, the view, 
		/// the document, the status bar, the library browser and the property browser.
		/// All other queries are forwarded to its reference provider.
		/// </summary>
		/// <param name="parentType">Type of parent that queries the references</param>
		/// <returns>The requested reference or null</returns>
		public virtual object ProvideReference (System.Type parentType)
		{
			// The own-type check comes first, so a query for any base type or interface of the
			// commander returns the commander itself and is never forwarded.
			if (parentType.IsInstanceOfType (this))
			{
				return this;
			}
			else if (parentType == typeof (NDrawingView))
			{
				return m_View;
			}
			else if (parentType == typeof (NDrawingDocument))
			{
				// The document is read through the view each time, so it tracks whichever document
				// the view currently displays.
				if (m_View == null)
					return null;
				return m_View.Document;
			}
			else if (parentType == typeof (UI.WinForm.Controls.NStatusBar))
			{
				return m_StatusBar;
			}
			else if (parentType == typeof (NLibraryBrowser))
			{
				return m_LibraryBrowser;
			}
			else if (parentType == typeof (NPropertyBrowser))
			{
				return m_PropertyBrowser;
			}
			else if (m_Provider != null)
			{
				// Only types this commander does not hold are forwarded; a held type returns its
				// field even when that field is null.
				return m_Provider.ProvideReference (parentType);
			}
			return null;
		}

		/// <summary>
		/// Creates a UI command to be wrapped in a Menu Manager command.
		/// </summary>
		/// <param name="command">The command the UI command is related to</param>
		/// <returns>Could be used to define some other UI commands</returns>
		public virtual object CreateUICommand (NDiagramCommand command)
		{
			UI.WinForm.Controls.NCommandContext uiCommand = new UI.WinForm.Controls.NCommandContext ();

			// The range ID, ID, text and tooltip are copied from the diagram command so the UI
			// context and the command share one identity.
			uiCommand.RangeID = command.RangeId;
			uiCommand.Properties.ID = command.Id;
			uiCommand.Properties.Text = command.Text;
			uiCommand.TooltipText = command.TooltipText;

			// A null shortcut is skipped, so the context keeps its own default shortcut instead of
			// being set to null.
			if(command.Shortcut != null)
			{
				uiCommand.Properties.Shortcut = command.Shortcut;
			}

			System.Windows.Forms.ImageList imageList = null;
			int index = -1;
			
			// The image is applied only when the command reports one; otherwise the context keeps
			// its default image settings.
			if(command.GetImageInfo (out imageList, out index))
			{
				uiCommand.Properties.ImageList = imageList;
				uiCommand.Properties.ImageIndex = index;
			}

			return uiCommand;
		}

		/// <summary>
		/// Creates a UNDO/REDO UI command to be wrapped in a Menu Manager command.
		/// </summary>
		/// <param name="command">The command the UI command is related to</param>
		/// <param name="undoCommand">If true the created UI command is an UNDO 
		/// command else it is a REDO command</param>
		/// <returns>Could be used to define some other UI commands</returns>
		public virtual object CreateUndoRedoUICommand (NDiagramCommand command, bool undoCommand)
		{
			// The flag chosen here decides whether this context acts as undo or redo; the rest
			// mirrors CreateUICommand.
			NUndoRedoCommandContext uiCommand = new NUndoRedoCommandContext (undoCommand);

			uiCommand.Properties.ID = command.Id;
			uiCommand.RangeID = command.RangeId;
			uiCommand.Properties.Text = command.Text;
			uiCommand.TooltipText = command.TooltipText;
			
			if(command.Shortcut != null)
			{
				uiCommand.Properties.Shortcut = command.Shortcut;
			}

			System.Windows.Forms.ImageList imageList = null;
			int index = -1;
			
			if(command.GetImageInfo (out imageList, out index))
			{
				uiCommand.Properties.ImageList = imageList;
				uiCommand.Properties.ImageIndex = index;
			}

			// The arrow is placed at the bottom, unlike the plain contexts built by
			// CreateUICommand.
			uiCommand.Properties.ShowArrowStyle = UI.WinForm.Controls.ShowArrowStyle.Bottom;

			return uiCommand;
		}
		
		/// <summary>
		/// Creates a combo command to be wrapped in a Menu Manager command.
		/// </summary>
		/// <param name="command">The command the UI command is related to</param>
		/// <returns>Could be used to define some other UI commands</returns>
		public virtual object CreateComboUICommand (NDiagramCommand command)
		{
			UI.WinForm.Controls.NComboBoxCommandContext uiCommand = 
										new UI.WinForm.Controls.NComboBoxCommandContext ();

			uiCommand.RangeID = command.RangeId;
			uiCommand.Properties.ID = command.Id;
			uiCommand.Properties.Text = command.Text;
			uiCommand.TooltipText = command.TooltipText;
			
			if(command.Shortcut != null)
			{
				uiCommand.Properties.Shortcut = command.Shortcut;
			}

			uiCommand.ListProperties.ColumnOnLeft = false;
			// The width is a fixed 70 and the combo is editable, so the user can type a value not
			// present in Options.
			uiCommand.PrefferedWidth = 70;
			uiCommand.Editable = true;
			// The item list is cleared before filling, so only this command's options appear.
			uiCommand.Items.Clear ();
			
			INDiagramComboCommand comboCommand = command as INDiagramComboCommand;
			
			// A command that is not a combo command, or has null Options, yields an empty editable
			// combo.
			if(comboCommand != null && comboCommand.Options != null)
			{
				for(int itemIndex = 0; itemIndex < comboCommand.Options.Length; itemIndex++)
				{
					uiCommand.Items.Add (
							new UI.WinForm.Controls.NListBoxItem (-1, 
							comboCommand.Options[itemIndex], false));
				}
			}

			return uiCommand;
		}
		
		/// <summary>
		/// Creates a menu command to be wrapped in a Menu Manager command.
		/// </summary>
		/// <param name="command">The command the UI command is related to</param>
		/// <returns>Could be used to define some other UI commands</returns>
		public virtual object CreateMenuUICommand (NDiagramCommand command)
		{
			UI.WinForm.Controls.NCommandContext uiCommand = 
				CreateUICommand (command) as UI.WinForm.Controls.NCommandContext;
				
			// An override of CreateUICommand that returns something other than an NCommandContext
			// makes this method return null.
			if(uiCommand == null)
				return null;
				
			// Without a command bars manager the menu is created with no sub-items.
			if(m_CommandBarsManager != null)
			{
				INDiagramMenuCommand menuCommand = command as INDiagramMenuCommand;
				
				if(menuCommand != null && menuCommand.Items != null)
				{
					foreach(int subContextID in menuCommand.Items)
					{
						UI.WinForm.Controls.NCommandContext 
							subContext = m_CommandBarsManager.Contexts.ContextFromID (subContextID);
							
						// Sub-item IDs with no registered context are skipped silently, so an
						// unknown ID leaves a gap rather than throwing.
						if(subContext != null)
						{
							uiCommand.Contexts.Add (subContext);
						}
					}
				}
			}

			return uiCommand;
		}

		/// <summary>
		/// Gets the NView that has the input focus
		/// </summary>
		public virtual NView GetFocusedView ()
		{
			// The main view wins only when it has focus; next comes the view of the expanded
			// library group, and otherwise the main view, even if unfocused or null.
			if(m_View != null && m_View.Focused)
				return m_View;
			
			if(m_LibraryBrowser != null)
			{
				NLibraryGroup libraryGroup = m_LibraryBrowser.ExpandedGroup;
			
				if(libraryGroup != null && libraryGroup.View.Focused)
					return libraryGroup.View;
			}
			
			return m_View;
		}

		/// <summary>
		/// Gets the style that the user would see in the properties browser unless 
		/// the user selects a new item from the object combo manually. This method takes 
		/// into account the anchor node in the selection and will return the anchor node as 
		/// style if it is a style.
		/// </summary>
		public virtual INStyleable GetAnchorStyleable ()
		{
			NDrawingDocument docment = this.Document;

			// null if no view or document
			if(m_View == null || docment == null)
				return null;

			// check for anchor node in the selection
			INStyleable anchorStyle = m_View.Selection.AnchorNode as INStyleable;
			
			// The anchor node is returned only when it is styleable; any other anchor falls back
			// to the document.
			if(anchorStyle != null)
				return anchorStyle;

			// no style is anchor node so the document will be the style that the
			// user will see in the property browser
			return docment;
		}

		/// <summary>
		/// Gets the style that the user would see in the properties browser unless the user 
		/// selects a new item from the object combo manually (anchor style) and the associated 
		/// batch format. This method takes into account the anchor node in the selection and will 
		/// return the anchor node as style if it is a style.
		/// </summary>
		public virtual bool GetAnchorStyleableAndBatchFormat (out INStyleable anchorStyleable, 
															  out Batches.NBatchFormat batchFormat)
		{
			// init output parameters
			anchorStyleable = null;
			// Both outputs are set first so they are null whenever the method returns false.
			batchFormat = null;

			NDrawingDocument document = this.Document;

			// null if no view or document
			if(m_View == null || document == null)
				return false;

			// check for anchor node in the selection
			INStyleable anchorStyle = m_View.Selection.AnchorNode as INStyleable;
			
			if(anchorStyle != null)
			{
				anchorStyleable = anchorStyle;
				batchFormat = m_View.Selection.BatchFormat;
				return true;
			}

			// no style is anchor node so the document will be the style that the
			// user will see in the property browser
			anchorStyleable = document;
			// For the document fallback a fresh batch format is built over a one-item list that
			// holds only the document.
			batchFormat = new Batches.NBatchFormat (document);

			// build the batch format
			NNodeList lists = new Dom.NNodeList ();
			
			lists.Add (document);
			
			batchFormat.Build (lists);
			
			// success
			return true;
		}

		/// <summary>
		/// Gets the anchor protection and the associated 
		/// batch action of the document. This method takes into 
		/// the anchor node in the selection and will return the 
		/// protection of the anchor node if it is a diagram element.
		/// </summary>
		public virtual bool GetAnchorProtectionAndBatchAction (out NAbilities anchorProtection,
															   out NAbilities anchorAbilities,
															   out Batches.NBatchAction batchAction)
		{
			// init output parameters
			anchorProtection = new NAbilities (AbilitiesMask.AllAbilities);
			// The defaults are returned on failure: protection set to all abilities and abilities
			// left empty.
			anchorAbilities = new NAbilities ();
			batchAction = null;

			NDrawingDocument document = this.Document;

			// null if no view or document
			if(m_View == null || document == null)
				return false;

			// check for anchor node in the selection
			INDiagramElement anchorElement = m_View.Selection.AnchorNode as INDiagramElement;
			
			if(anchorElement != null)
			{
				anchorProtection = anchorElement.Protection;
				anchorAbilities = anchorElement.Abilities;
				batchAction = m_View.Selection.BatchAction;
				return true;
			}

			// no element is anchor node so the document will be the shape that the
			// user will see in the property browser
			anchorAbilities = document.Abilities;
			anchorProtection = document.Protection;
			// As in GetAnchorStyleableAndBatchFormat, a new batch action is built over a list that
			// holds only the document.
			batchAction = new Batches.NBatchAction (document);

			// build the batch format
			NNodeList lists = new Dom.NNodeList ();
			
			lists.Add (document);
			
			batchAction.Build (lists);
			
			// success
			return true;
		}

		/// <summary>
		/// Gets the anchor iteraction style and the associated batch action of the document.
		/// This method takes into the anchor node in the selection and will return the 
		/// interaction style of the anchor node if it is a node.
		/// </summary>
		public virtual bool GetAnchorInteractionStyleAndBatchAction (out NInteractionStyle anchorInteractionStyle, 
																	 out Batches.NBatchAction batchAction)
		{
			// init output parameters
			anchorInteractionStyle = new NInteractionStyle ();
			batchAction = null;

			NDrawingDocument document = this.Document;

			// null if no view or document
			if(m_View == null || document == null)
				return false;

			// check for anchor node in the selection
			NShape anchorShape = m_View.Selection.AnchorNode as NShape;
			
			if(anchorShape != null)
			{
				anchorInteractionStyle = anchorShape.InteractionStyle;
				batchAction = m_View.Selection.BatchAction;
				return true;
			}
			
			// Unlike the two methods above, there is no document fallback; the method fails unless
			// the anchor node is a shape.
			return false;
		}
		
		/// <summary>
		/// Save the current document if the user chooses to do so.
		/// </summary>
		/// <returns>False if the user cancelled, otherwise true</returns>
		public virtual bool SaveDocumentIfModified ()
		{
			NDrawingDocument doc = this.Document;

			// No document, or an unmodified one, needs no prompt and counts as not cancelled.
			if(doc == null)
				return true;

			if(!doc.IsModified)
				return true;

			System.Windows.Forms.DialogResult presssedButton = 
				System.Windows.Forms.MessageBox.Show ("Do you want to save your changes?", 
												"Save your changes", 
												System.Windows.Forms.MessageBoxButtons.YesNoCancel);
		
			if(presssedButton == System.Windows.Forms.DialogResult.Cancel)
				return false;

			// No is returned as true with nothing saved, so the caller goes on and the changes are
			// discarded.
			if(presssedButton == System.Windows.Forms.DialogResult.Yes)
			{
				Diagram.Extensions.NPersistencyManager manager = 
					new Diagram.Extensions.NPersistencyManager ();
				manager.SaveDrawingToFile (doc);
			}
		
			return true;
		}
		/// <summary>
		/// Invokes the exit delegate.
		/// </summary>
		public virtual void Exit ()
		{
			// Exit and ShowCustomizeDialog do nothing while their delegate is unset.
			if(m_DelegateExit != null)
				m_DelegateExit ();
		}
		/// <summary>
		/// Invokes the Customize dialog delegate.
		/// </summary>
		public virtual void ShowCustomizeDialog ()
		{
			if(m_DelegateShowCustomizeDialog != null)
				m_DelegateShowCustomizeDialog ();
		}
		/// <summary>
		/// Shows a categorized dialog for editing the options of the diagram and the view.
		/// </summary>
		public virtual void ShowOptionsDialog ()
		{
			Diagram.Editors.NDiagramOptionsEditor optionsDialog = new Diagram.Editors.NDiagramOptionsEditor ();
			
			NDrawingDocument doc = Document;
			
			if(doc != null)
			{
				// create and add a drawing document options category
				NDrawingDocumentOptionsCategory category = new NDrawingDocumentOptionsCategory (doc);
				optionsDialog.Categories.Add (category);
			}
			
			if(m_View != null)
			{
				// create and add a drawing view options category
				NDrawingViewOptionsCategory category = new NDrawingViewOptionsCategory (m_View);
				optionsDialog.Categories.Add (category);
			}

			// The dialog is shown only when at least one category was added, so with no view and
			// no document nothing appears.
			if (optionsDialog.Categories.Count > 0)
			{
				// display the dialog
				optionsDialog.ShowInHostForm ();
			}
		}

	#endregion

	#region Properties

		/// <summary>
		/// A collection with all available diagram commands.
		/// </summary>
		public NDiagramCommandCollection Commands
		{
			set
			{
				m_Commands = value;
				// Reassigning the collection re-binds the new commands to this commander through
				// UpdateReferences.
				UpdateReferences (m_Provider);
			}
			get
			{
				return m_Commands;
			}
		}
		/// <summary>
		/// NDrawingView with which this NDiagramCommander works
		/// </summary>
		public NDrawingView View
		{
			set
			{
				// Events are detached from the old view before the field changes, since detaching
				// reads the current m_View and its document.
				DetachFromView ();
				m_View = value;
				AttachToView ();
				// References are refreshed after attaching so the commands see the new view and
				// its document.
				UpdateReferences (m_Provider);
			}
			get
			{
				return m_View;
			}
		}
		/// <summary>
		/// Status bar to be used by the commands.
		/// </summary>
		public UI.WinForm.Controls.NStatusBar StatusBar
		{
			set
			{
				m_StatusBar = value;
				UpdateReferences (m_Provider);
			}
			get
			{
				return m_StatusBar;
			}
		}
		/// <summary>
		/// Property browser to be used by the commands.
		/// </summary>
		public NPropertyBrowser PropertyBrowser
		{
			set
			{
				m_PropertyBrowser = value;
				UpdateReferences (m_Provider);
			}
			get
			{
				return m_PropertyBrowser;
			}
		}
		/// <summary>
		/// Library browser to be used by the commands.
		/// </summary>
		public NLibraryBrowser LibraryBrowser
		{
			set
			{
				m_LibraryBrowser = value;
				UpdateReferences (m_Provider);
			}
			get
			{
				return m_LibraryBrowser;
			}
		}
		/// <summary>
		/// Pan and zoom control to be used by the commands.
		/// </summary>
		public NPanAndZoomControl PanAndZoomControl
		{
			set
			{
				m_PanAndZoomControl = value;
				UpdateReferences (m_Provider);
			}
			get
			{
				return m_PanAndZoomControl;
			}
		}

		/// <summary>
		/// Gets the current document (the one displayed in the current view).
		/// </summary>
		[System.ComponentModel.Browsable (false)]
		public NDrawingDocument Document
		{
			get
			{
				if(m_View == null)
					return null;

				return m_View.Document;
			}
		}

		/// <summary>
		/// Gets the current controller (of the current view).
		/// </summary>
		[System.ComponentModel.Browsable (false)]
		public NController Controller
		{
			get
			{
				if(m_View == null)
					return null;

				return m_View.Controller;
			}
		}
		/// <summary>
		/// Gets the current selection (of the current view).
		/// </summary>
		[System.ComponentModel.Browsable (false)]
		public NSelection Selection
		{
			get
			{
				if(m_View == null)
					return null;

				return m_View.Selection;
			}
		}

	#endregion

	#region Protected methods

		/// <summary>
		/// Attaches to the current view to get its events.
		/// </summary>
		protected virtual void AttachToView ()
		{
			if(m_View == null)
				return;
			
			// The document-change events are hooked here so the commander can follow the document
			// shown by this view.
			m_View.EventSinkService.DisplayedDocumentChanging += new Diagram.DocumentCancelEventHandler (OnDisplayedDocumentChanging);
			m_View.EventSinkService.DisplayedDocumentChanged += new Diagram.DocumentEventHandler (OnDisplayedDocumentChanged);
			AttachToDocument ();
		}
		/// <summary>
		/// Detaches from the current view to get its events.
		/// </summary>
		protected virtual void DetachFromView ()
		{
			if(m_View == null)
				return;

			// Removing a new delegate instance works because delegate equality compares the target
			// and the method.
			m_View.EventSinkService.DisplayedDocumentChanging -= new Diagram.DocumentCancelEventHandler (OnDisplayedDocumentChanging);
			m_View.EventSinkService.DisplayedDocumentChanged -= new Diagram.DocumentEventHandler (OnDisplayedDocumentChanged);

			DetachFromDocument ();
		}
		/// <summary>
		/// Attaches to the current document to get its events.
		/// </summary>
		protected virtual void AttachToDocument ()
		{
			NDrawingDocument doc = Document;
			
			if(doc == null)
				return;

			doc.EventSinkService.DocumentModified += new Diagram.DocumentEventHandler (OnDocumentModified);
		}
		/// <summary>
		/// Detaches from the current document to get its events.
		/// </summary>
		protected virtual void DetachFromDocument ()
		{
			NDrawingDocument doc = Document;

			if(doc == null)
				return;

			doc.EventSinkService.DocumentModified -= new Diagram.DocumentEventHandler (OnDocumentModified);
		}
		/// <summary>
		/// View received an OnDisplayedDocumentChanging event.
		/// </summary>
		protected virtual void OnDisplayedDocumentChanging (Diagram.NDocumentCancelEventArgs args)
		{
			// This runs before the view swaps documents, while Document still returns the old one,
			// so the handler comes off the right document.
			DetachFromDocument ();
			UpdateReferences (m_Provider);
		}
		/// <summary>
		/// View received an OnDisplayedDocumentChanged event.
		/// </summary>
		protected virtual void OnDisplayedDocumentChanged (Diagram.NDocumentEventArgs args)
		{
			// Document now returns the new document, so the handler is attached to it.
			AttachToDocument ();
			UpdateReferences (m_Provider);
		}
		/// <summary>
		/// Document received an OnDocumentModified event.
		/// </summary>
		protected virtual void OnDocumentModified (Diagram.NDocumentEventArgs args)
		{
			// Any change to the document drops the selection's cached batches, so they are rebuilt
			// against the changed document.
			if(m_View == null)
				return;

			// invalidate the batches for the currently selection
			m_View.Selection.InvalidateBatches ();
		}

	#endregion

	#region Fields

		/// <summary>
		/// A collection with all available diagram commands.
		/// </summary>
		[NonSerialized]
		internal NDiagramCommandCollection m_Commands = null;
		/// <summary>
		/// Pointer to an external delegate invoked when the exit command is executed.
		/// </summary>
		[NonSerialized]
		internal SimpleMethod m_DelegateExit = null;
		/// <summary>
		/// Delegate to show the command customization dialog.
		/// </summary>
		[NonSerialized]
		internal SimpleMethod m_DelegateShowCustomizeDialog = null;
		/// <summary>
		/// Pointer to the object that provided the old commands with references.
		/// </summary>
		[NonSerialized]
		[NReferenceField]
		internal INReferenceProvider m_Provider = null;
		/// <summary>
		/// Command bars manager obtained from the reference provider.
		/// </summary>
		[NonSerialized]
		[NReferenceField]
		internal NDiagramCommandBarsManager m_CommandBarsManager = null;
		/// <summary>
		/// Reference to the NDrawingView that this NDiagramCommander works with.
		/// </summary>
		[NonSerialized]
		[NReferenceField]
		internal NDrawingView m_View = null;
		/// <summary>
		/// NStatusBar to be used by the commands.
		/// </summary>
		[NonSerialized]
		[NReferenceField]
		internal UI.WinForm.Controls.NStatusBar m_StatusBar = null;
		/// <summary>
		/// NPropertyBrowser to be used by the commands.
		/// </summary>
		[NonSerialized]
		[NReferenceField]
		internal NPropertyBrowser m_PropertyBrowser = null;
		/// <summary>
		/// NLibraryBrowser to be used by the commands.
		/// </summary>
		[NonSerialized]
		[NReferenceField]
		internal NLibraryBrowser m_LibraryBrowser = null;
		/// <summary>
		/// NPanAndZoomControl to be used by the commands.
		/// </summary>
		[NonSerialized]
		[NReferenceField]
		internal NPanAndZoomControl m_PanAndZoomControl = null;

	#endregion
	}
}
