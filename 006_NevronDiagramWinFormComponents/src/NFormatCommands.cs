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
	public class NMakeUnderlineTextCommand : NDiagramCheckButtonCommand
	{
		public NMakeUnderlineTextCommand() : base((int)DiagramCommandRange.BatchFormat, (int)DiagramCommand.MakeUnderlineText, "Underline", "Underline") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.Document == null)
					return false;
				return true;
			}
		}
		public override bool Checked
		{
			get
			{
				if (m_Commander == null)
					return false;
				INStyleable styleable = m_Commander.GetAnchorStyleable();
				if (styleable == null)
					return false;
				NTextStyle textStyle = styleable.ComposeTextStyle();
				if (textStyle == null)
					return false;
				return (textStyle.FontStyle.Style & System.Drawing.FontStyle.Underline) != System.Drawing.FontStyle.Regular;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			INStyleable styleable = null;
			NBatchFormat batchFormat = null;
			if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;
			NTransactionResult result = batchFormat.MakeUnderlineText(!this.Checked, false);
			m_Commander.m_View.ProcessTransactionResult(result);
		}
	}

	public class NAlignTextLeftCommand : NDiagramCheckButtonCommand
	{
		public NAlignTextLeftCommand() : base((int)DiagramCommandRange.BatchFormat, (int)DiagramCommand.AlignTextLeft, "Align text left", "Align text left") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.Document == null)
					return false;
				return true;
			}
		}
		public override bool Checked
		{
			get
			{
				if (m_Commander == null)
					return false;
				INStyleable styleable = m_Commander.GetAnchorStyleable();
				if (styleable == null)
					return false;
				NTextStyle textStyle = styleable.ComposeTextStyle();
				if (textStyle == null)
					return false;
				return textStyle.StringFormatStyle.HorzAlign == HorzAlign.Left;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			INStyleable styleable = null;
			NBatchFormat batchFormat = null;
			if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;
			NTransactionResult result = batchFormat.AlignTextHorizontally(HorzAlign.Left, false);
			m_Commander.m_View.ProcessTransactionResult(result);
		}
	}

	public class NAlignTextCenterCommand : NDiagramCheckButtonCommand
	{
		public NAlignTextCenterCommand() : base((int)DiagramCommandRange.BatchFormat, (int)DiagramCommand.AlignTextCenter, "Align text center", "Align text center") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.Document == null)
					return false;
				return true;
			}
		}
		public override bool Checked
		{
			get
			{
				if (m_Commander == null)
					return false;
				INStyleable styleable = m_Commander.GetAnchorStyleable();
				if (styleable == null)
					return false;
				NTextStyle textStyle = styleable.ComposeTextStyle();
				if (textStyle == null)
					return false;
				return textStyle.StringFormatStyle.HorzAlign == HorzAlign.Center;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			INStyleable styleable = null;
			NBatchFormat batchFormat = null;
			if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;
			NTransactionResult result = batchFormat.AlignTextHorizontally(HorzAlign.Center, false);
			m_Commander.m_View.ProcessTransactionResult(result);
		}
	}

	public class NAlignTextMiddleCommand : NDiagramCheckButtonCommand
	{
		public NAlignTextMiddleCommand() : base((int)DiagramCommandRange.BatchFormat, (int)DiagramCommand.AlignTextMiddle, "Align text middle", "Align text middle") { }
		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.Document == null)
					return false;
				return true;
			}
		}
		public override bool Checked
		{
			get
			{
				if (m_Commander == null)
					return false;
				INStyleable styleable = m_Commander.GetAnchorStyleable();
				if (styleable == null)
					return false;
				NTextStyle textStyle = styleable.ComposeTextStyle();
				if (textStyle == null)
					return false;
				return textStyle.StringFormatStyle.VertAlign == VertAlign.Center;
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			INStyleable styleable = null;
			NBatchFormat batchFormat = null;
			if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;
			NTransactionResult result = batchFormat.AlignTextVertically(VertAlign.Center, false);
			m_Commander.m_View.ProcessTransactionResult(result);
		}
	}

	public class NChangeTextStyleCommand : NDiagramButtonCommand
	{
		public NChangeTextStyleCommand() : base((int)DiagramCommandRange.BatchFormat, (int)DiagramCommand.ChangeTextStyle, "Text style...", "Text style") { }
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
			INStyleable styleable = null;
			NBatchFormat batchFormat = null;
			if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;
			// the style is edited on a copy of the one the anchor shows
			NTextStyle initialStyle = (NTextStyle)styleable.ComposeTextStyle().Clone();
			NTextStyle style = null;
			if (!Nevron.Editors.NObjectTypeEditor.Edit(initialStyle, out style))
				return;
			NTransactionResult result = batchFormat.ChangeTextStyle(style, false);
			m_Commander.m_View.ProcessTransactionResult(result);
		}
	}

	public class NChangeShadowStyleCommand : NDiagramButtonCommand
	{
		public NChangeShadowStyleCommand() : base((int)DiagramCommandRange.BatchFormat, (int)DiagramCommand.ChangeShadowStyle, "Shadow style...", "Shadow style") { }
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
			INStyleable styleable = null;
			NBatchFormat batchFormat = null;
			if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;
			// the style is edited on a copy of the one the anchor shows
			NShadowStyle initialStyle = (NShadowStyle)styleable.ComposeShadowStyle().Clone();
			NShadowStyle style = null;
			if (!Nevron.Editors.NObjectTypeEditor.Edit(initialStyle, out style))
				return;
			NTransactionResult result = batchFormat.ChangeShadowStyle(style, false);
			m_Commander.m_View.ProcessTransactionResult(result);
		}
	}

	public class NChangeStartArrowheadStyleCommand : NDiagramButtonCommand
	{
		public NChangeStartArrowheadStyleCommand() : base((int)DiagramCommandRange.BatchFormat, (int)DiagramCommand.ChangeStartArrowheadStyle, "Start arrowhead style...", "Start arrowhead style") { }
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
			INStyleable styleable = null;
			NBatchFormat batchFormat = null;
			if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;
			// the style is edited on a copy of the one the anchor shows
			NArrowheadStyle initialStyle = (NArrowheadStyle)styleable.ComposeStartArrowheadStyle().Clone();
			NArrowheadStyle style = null;
			if (!Nevron.Editors.NObjectTypeEditor.Edit(initialStyle, out style))
				return;
			NTransactionResult result = batchFormat.ChangeStartArrowheadStyle(style, false);
			m_Commander.m_View.ProcessTransactionResult(result);
		}
	}

	public class NChangeEndArrowheadStyleCommand : NDiagramButtonCommand
	{
		public NChangeEndArrowheadStyleCommand() : base((int)DiagramCommandRange.BatchFormat, (int)DiagramCommand.ChangeEndArrowheadStyle, "End arrowhead style...", "End arrowhead style") { }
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
			INStyleable styleable = null;
			NBatchFormat batchFormat = null;
			if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;
			// the style is edited on a copy of the one the anchor shows
			NArrowheadStyle initialStyle = (NArrowheadStyle)styleable.ComposeEndArrowheadStyle().Clone();
			NArrowheadStyle style = null;
			if (!Nevron.Editors.NObjectTypeEditor.Edit(initialStyle, out style))
				return;
			NTransactionResult result = batchFormat.ChangeEndArrowheadStyle(style, false);
			m_Commander.m_View.ProcessTransactionResult(result);
		}
	}

	public class NChangeBridgeStyleCommand : NDiagramButtonCommand
	{
		public NChangeBridgeStyleCommand() : base((int)DiagramCommandRange.BatchFormat, (int)DiagramCommand.ChangeBridgeStyle, "Bridge style...", "Bridge style") { }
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
			INStyleable styleable = null;
			NBatchFormat batchFormat = null;
			if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;
			// the style is edited on a copy of the one the anchor shows
			NBridgeStyle initialStyle = (NBridgeStyle)styleable.ComposeBridgeStyle().Clone();
			NBridgeStyle style = null;
			if (!Nevron.Editors.NObjectTypeEditor.Edit(initialStyle, out style))
				return;
			NTransactionResult result = batchFormat.ChangeBridgeStyle(style, false);
			m_Commander.m_View.ProcessTransactionResult(result);
		}
	}

	public class NChangeInteractivityStyleCommand : NDiagramButtonCommand
	{
		public NChangeInteractivityStyleCommand() : base((int)DiagramCommandRange.BatchFormat, (int)DiagramCommand.ChangeInteractivityStyle, "Interactivity style...", "Interactivity style") { }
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
			INStyleable styleable = null;
			NBatchFormat batchFormat = null;
			if (!m_Commander.GetAnchorStyleableAndBatchFormat(out styleable, out batchFormat))
				return;
			// the style is edited on a copy of the one the anchor shows
			NInteractivityStyle initialStyle = (NInteractivityStyle)styleable.ComposeInteractivityStyle().Clone();
			NInteractivityStyle style = null;
			if (!Nevron.Editors.NObjectTypeEditor.Edit(initialStyle, out style))
				return;
			NTransactionResult result = batchFormat.ChangeInteractivityStyle(style, false);
			m_Commander.m_View.ProcessTransactionResult(result);
		}
	}

	public class NChangeProtectionCommand : NDiagramButtonCommand
	{
		public NChangeProtectionCommand() : base((int)DiagramCommandRange.BatchFormat, (int)DiagramCommand.ChangeProtection, "Protection...", "Protection") { }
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
			NAbilities protection;
			NAbilities abilities;
			NBatchAction batchAction = null;
			if (!m_Commander.GetAnchorProtectionAndBatchAction(out protection, out abilities, out batchAction))
				return;
			NAbilities newProtection;
			if (!Nevron.Editors.NAbilitiesTypeEditor.Edit(protection, abilities, out newProtection))
				return;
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
			if (!m_Commander.GetAnchorInteractionStyleAndBatchAction(out interactionStyle, out batchAction))
				return;
			NInteractionStyle newStyle;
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
			NStyle newStyle;
			if (!Nevron.Editors.NObjectTypeEditor.Edit(style, out newStyle))
				return;
			document.StartTransaction("Style sheets");
			document.Style = newStyle;
			document.Commit();
			document.SmartRefreshAllViews();
		}
	}
}
