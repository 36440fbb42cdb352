/*
 * Provides the format commands, which come in three kinds. Text toggles subclass
 * NTextFormatCommand: IsChecked decides the checked state from an NTextStyle, and Format applies
 * the change through an NBatchFormat. Style editors subclass NChangeStyleCommand<T>, pairing a
 * Compose that reads one style from an INStyleable with a Change that writes a style back through
 * the batch. Protection, interaction style and document style sheets are plain button commands.
 * Each of these fetches the current value, opens an editor, and applies the result only if the
 * editor returns true.
 */
using System;
using System.Windows.Forms;

using Nevron.Dom;
using Nevron.GraphicsCore;
using Nevron.Diagram;
using Nevron.Diagram.Batches;
using Nevron.Diagram.Extensions;
using Nevron.Diagram.WinForm;
using Nevron.UI.WinForm.Controls;
using Nevron.UI.WinForm.Docking;

namespace Nevron.Diagram.WinForm.Components
{
	public class NMakeUnderlineTextCommand : NTextFormatCommand
	{
		public NMakeUnderlineTextCommand() : base((int)DiagramCommand.MakeUnderlineText, "Underline") { }

		protected override bool IsChecked(NTextStyle textStyle)
		{
			// FontStyle is a flags value, so underline is tested by masking its bit. For example,
			// Bold|Underline masked with Underline gives Underline, not Regular, so the command
			// reads as checked.
			return (textStyle.FontStyle.Style & System.Drawing.FontStyle.Underline) != System.Drawing.FontStyle.Regular;
		}
		protected override NTransactionResult Format(NBatchFormat batchFormat)
		{
			// Passes the opposite of the current Checked state, so the command toggles. Text that
			// is not underlined gets underlined, and underlined text loses it.
			return batchFormat.MakeUnderlineText(!this.Checked, false);
		}
	}

	public class NAlignTextLeftCommand : NTextFormatCommand
	{
		public NAlignTextLeftCommand() : base((int)DiagramCommand.AlignTextLeft, "Align text left") { }

		protected override bool IsChecked(NTextStyle textStyle)
		{
			// Checked only when the horizontal alignment is exactly Left; any other value leaves
			// it unchecked.
			return textStyle.StringFormatStyle.HorzAlign == HorzAlign.Left;
		}
		protected override NTransactionResult Format(NBatchFormat batchFormat)
		{
			return batchFormat.AlignTextHorizontally(HorzAlign.Left, false);
		}
	}

	public class NAlignTextCenterCommand : NTextFormatCommand
	{
		public NAlignTextCenterCommand() : base((int)DiagramCommand.AlignTextCenter, "Align text center") { }

		protected override bool IsChecked(NTextStyle textStyle)
		{
			return textStyle.StringFormatStyle.HorzAlign == HorzAlign.Center;
		}
		protected override NTransactionResult Format(NBatchFormat batchFormat)
		{
			return batchFormat.AlignTextHorizontally(HorzAlign.Center, false);
		}
	}

	public class NAlignTextMiddleCommand : NTextFormatCommand
	{
		public NAlignTextMiddleCommand() : base((int)DiagramCommand.AlignTextMiddle, "Align text middle") { }

		protected override bool IsChecked(NTextStyle textStyle)
		{
			// Middle means vertical Center here, while the center command above tests horizontal
			// Center.
			return textStyle.StringFormatStyle.VertAlign == VertAlign.Center;
		}
		protected override NTransactionResult Format(NBatchFormat batchFormat)
		{
			// Goes through AlignTextVertically, unlike the left and center commands, which use
			// AlignTextHorizontally.
			return batchFormat.AlignTextVertically(VertAlign.Center, false);
		}
	}

	public class NChangeTextStyleCommand : NChangeStyleCommand<NTextStyle>
	{
		public NChangeTextStyleCommand() : base((int)DiagramCommand.ChangeTextStyle, "Text style...") { }

		/// <summary>
		/// Compose and Change together fix which single style this command edits; here both work on
		/// the text style.
		/// </summary>
		protected override NTextStyle Compose(INStyleable styleable)
		{
			return styleable.ComposeTextStyle();
		}
		protected override NTransactionResult Change(NBatchFormat batchFormat, NTextStyle style)
		{
			return batchFormat.ChangeTextStyle(style, false);
		}
	}

	public class NChangeShadowStyleCommand : NChangeStyleCommand<NShadowStyle>
	{
		public NChangeShadowStyleCommand() : base((int)DiagramCommand.ChangeShadowStyle, "Shadow style...") { }

		protected override NShadowStyle Compose(INStyleable styleable)
		{
			return styleable.ComposeShadowStyle();
		}
		protected override NTransactionResult Change(NBatchFormat batchFormat, NShadowStyle style)
		{
			return batchFormat.ChangeShadowStyle(style, false);
		}
	}

	public class NChangeStartArrowheadStyleCommand : NChangeStyleCommand<NArrowheadStyle>
	{
		public NChangeStartArrowheadStyleCommand() : base((int)DiagramCommand.ChangeStartArrowheadStyle, "Start arrowhead style...") { }

		protected override NArrowheadStyle Compose(INStyleable styleable)
		{
			// Start and end arrowheads share the NArrowheadStyle type, so this command and the
			// next differ only in which Compose and Change methods they call.
			return styleable.ComposeStartArrowheadStyle();
		}
		protected override NTransactionResult Change(NBatchFormat batchFormat, NArrowheadStyle style)
		{
			return batchFormat.ChangeStartArrowheadStyle(style, false);
		}
	}

	public class NChangeEndArrowheadStyleCommand : NChangeStyleCommand<NArrowheadStyle>
	{
		public NChangeEndArrowheadStyleCommand() : base((int)DiagramCommand.ChangeEndArrowheadStyle, "End arrowhead style...") { }

		protected override NArrowheadStyle Compose(INStyleable styleable)
		{
			return styleable.ComposeEndArrowheadStyle();
		}
		protected override NTransactionResult Change(NBatchFormat batchFormat, NArrowheadStyle style)
		{
			return batchFormat.ChangeEndArrowheadStyle(style, false);
		}
	}

	public class NChangeBridgeStyleCommand : NChangeStyleCommand<NBridgeStyle>
	{
		public NChangeBridgeStyleCommand() : base((int)DiagramCommand.ChangeBridgeStyle, "Bridge style...") { }

		protected override NBridgeStyle Compose(INStyleable styleable)
		{
			return styleable.ComposeBridgeStyle();
		}
		protected override NTransactionResult Change(NBatchFormat batchFormat, NBridgeStyle style)
		{
			return batchFormat.ChangeBridgeStyle(style, false);
		}
	}

	public class NChangeInteractivityStyleCommand : NChangeStyleCommand<NInteractivityStyle>
	{
		public NChangeInteractivityStyleCommand() : base((int)DiagramCommand.ChangeInteractivityStyle, "Interactivity style...") { }

		protected override NInteractivityStyle Compose(INStyleable styleable)
		{
			return styleable.ComposeInteractivityStyle();
		}
		protected override NTransactionResult Change(NBatchFormat batchFormat, NInteractivityStyle style)
		{
			return batchFormat.ChangeInteractivityStyle(style, false);
		}
	}

	public class NChangeProtectionCommand : NDiagramButtonCommand
	{
		public NChangeProtectionCommand() : base((int)DiagramCommandRange.BatchFormat, (int)DiagramCommand.ChangeProtection, "Protection...", "Protection") { }
		public override bool Enabled
		{
			get
			{
				// Only a commander and a document are checked here. Whether there is an anchor to
				// edit is decided later, in Execute.
				if (m_Commander == null || m_Commander.Document == null)
					return false;
				return true;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NAbilities protection;
			NAbilities abilities;
			NBatchAction batchAction = null;
			// GetAnchorProtectionAndBatchAction fills all three out values. When it returns false,
			// the command stops with nothing changed.
			if (!m_Commander.GetAnchorProtectionAndBatchAction(out protection, out abilities, out batchAction))
				return;
			NAbilities newProtection;
			// The editor receives the current protection together with the abilities. A false
			// return ends the command before any change is made.
			if (!Nevron.Editors.NAbilitiesTypeEditor.Edit(protection, abilities, out newProtection))
				return;
			// The batch change's NTransactionResult is handed to the view's
			// ProcessTransactionResult.
			NTransactionResult result = batchAction.ChangeProtection(newProtection, false);
			m_Commander.m_View.ProcessTransactionResult(result);
		}
	}

	public class NChangeInteractionStyleCommand : NDiagramButtonCommand
	{
		public NChangeInteractionStyleCommand() : base((int)DiagramCommandRange.BatchFormat, (int)DiagramCommand.ChangeInteractionStyle, "Interaction style...", "Interaction style") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.Document == null)
					return false;
				return true;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NInteractionStyle interactionStyle;
			NBatchAction batchAction = null;
			// The commander supplies the current interaction style and the batch action. A false
			// return ends the command with nothing changed.
			if (!m_Commander.GetAnchorInteractionStyleAndBatchAction(out interactionStyle, out batchAction))
				return;
			NInteractionStyle newStyle;
			// Only an edit for which the editor returns true reaches ChangeInteractionStyle.
			if (!Nevron.Editors.NObjectTypeEditor.Edit(interactionStyle, out newStyle))
				return;
			NTransactionResult result = batchAction.ChangeInteractionStyle(newStyle, false);
			m_Commander.m_View.ProcessTransactionResult(result);
		}
	}

	public class NDocumentStyleSheetsCommand : NDiagramButtonCommand
	{
		public NDocumentStyleSheetsCommand() : base((int)DiagramCommandRange.DocumentFormat, (int)DiagramCommand.DocumentStyleSheets, "Style sheets...", "Style sheets") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.Document == null)
					return false;
				return true;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			if (document == null)
				return;
			// the document's style is the style sheet its shapes inherit from
			NStyle style = document.Style == null ? new NStyle() : (NStyle)document.Style.Clone();
			// The editor is given style, not document.Style itself, so a false return leaves
			// document.Style unassigned.
			NStyle newStyle;
			if (!Nevron.Editors.NObjectTypeEditor.Edit(style, out newStyle))
				return;
			// The assignment is placed between StartTransaction and Commit, so it is made as one
			// named transaction. SmartRefreshAllViews then redraws the document's views.
			document.StartTransaction("Style sheets");
			document.Style = newStyle;
			document.Commit();
			document.SmartRefreshAllViews();
		}
	}
}
