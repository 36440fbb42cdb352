using System;

using Nevron.GraphicsCore;
using Nevron.Diagram;
using Nevron.Diagram.Batches;
using Nevron.Diagram.WinForm;

namespace Nevron.Diagram.WinForm.Components
{
	/// <summary>
	/// Base of the check commands that show and change a state of the view.
	/// </summary>
	public abstract class NViewStateCommand : NDiagramCheckButtonCommand
	{
		public NViewStateCommand(int rangeId, int id, string text) : base(rangeId, id, text, text) { }

		public override bool Enabled
		{
			get
			{
				if (m_Commander == null || m_Commander.m_View == null)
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
				NDrawingView view = m_Commander.m_View;
				if (view == null)
					return false;
				return IsChecked(view);
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingView view = m_Commander.m_View;
			if (view == null)
				return;
			Apply(view);
		}

		protected abstract bool IsChecked(NDrawingView view);
		protected abstract void Apply(NDrawingView view);
	}

	/// <summary>
	/// Base of the commands that enable one tool of the view.
	/// </summary>
	public abstract class NEnableToolCommand : NViewStateCommand
	{
		public NEnableToolCommand(int id, string text, string toolName) : base((int)DiagramCommandRange.Tools, id, text)
		{
			m_sToolName = toolName;
		}

		protected override bool IsChecked(NDrawingView view)
		{
			return view.Controller.Tools.IsToolEnabled(m_sToolName);
		}
		protected override void Apply(NDrawingView view)
		{
			view.Controller.Tools.SingleEnableTool(m_sToolName);
		}

		internal string m_sToolName;
	}

	/// <summary>
	/// Base of the commands that set the type of the connectors the connector tool creates, and enable it.
	/// </summary>
	public abstract class NSetNewConnectorTypeCommand : NViewStateCommand
	{
		public NSetNewConnectorTypeCommand(int id, string text, ConnectorType connectorType) : base((int)DiagramCommandRange.Tools, id, text)
		{
			m_ConnectorType = connectorType;
		}

		protected override bool IsChecked(NDrawingView view)
		{
			NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
			if (tool == null)
				return false;
			return tool.ConnectorType == m_ConnectorType;
		}
		protected override void Apply(NDrawingView view)
		{
			NCreateConnectorTool tool = view.Controller.Tools.GetToolByName(NDWFR.ToolCreateConnector) as NCreateConnectorTool;
			if (tool == null)
				return;
			tool.ConnectorType = m_ConnectorType;
			view.Controller.Tools.SingleEnableTool(NDWFR.ToolCreateConnector);
		}

		internal ConnectorType m_ConnectorType;
	}

	/// <summary>
	/// Base of the commands that run a batch on the selection of the view.
	/// </summary>
	public abstract class NSelectionBatchCommand : NBatchButtonCommand
	{
		public NSelectionBatchCommand(int rangeId, int id, string text) : base(rangeId, id, text, text) { }
		public NSelectionBatchCommand(int rangeId, int id, string text, Nevron.UI.WinForm.Controls.NShortcut shortcut) : base(rangeId, id, text, text, shortcut) { }

		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NDrawingDocument document = m_Commander.Document;
			NDrawingView view = m_Commander.m_View;
			if (document == null || view == null)
				return;
			NTransactionResult result = Run(view, document);
			view.ProcessTransactionResult(result);
		}
		protected override bool IsEnabled()
		{
			return CanRun(m_Commander.m_View, m_Commander.Document);
		}

		protected abstract NTransactionResult Run(NDrawingView view, NDrawingDocument document);
		protected abstract bool CanRun(NDrawingView view, NDrawingDocument document);
	}

	/// <summary>
	/// Base of the check commands that show and change the text format of the anchor.
	/// </summary>
	public abstract class NTextFormatCommand : NDiagramCheckButtonCommand
	{
		public NTextFormatCommand(int id, string text) : base((int)DiagramCommandRange.BatchFormat, id, text, text) { }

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
				return IsChecked(textStyle);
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
			NTransactionResult result = Format(batchFormat);
			m_Commander.m_View.ProcessTransactionResult(result);
		}

		protected abstract bool IsChecked(NTextStyle textStyle);
		protected abstract NTransactionResult Format(NBatchFormat batchFormat);
	}

	/// <summary>
	/// Base of the commands that edit a style of the anchor and apply it to the selection.
	/// </summary>
	public abstract class NChangeStyleCommand<TStyle> : NDiagramButtonCommand where TStyle : class, ICloneable
	{
		public NChangeStyleCommand(int id, string text) : base((int)DiagramCommandRange.BatchFormat, id, text, text.TrimEnd('.')) { }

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
			TStyle style = null;
			if (!Nevron.Editors.NObjectTypeEditor.Edit((TStyle)Compose(styleable).Clone(), out style))
				return;
			NTransactionResult result = Change(batchFormat, style);
			m_Commander.m_View.ProcessTransactionResult(result);
		}

		protected abstract TStyle Compose(INStyleable styleable);
		protected abstract NTransactionResult Change(NBatchFormat batchFormat, TStyle style);
	}

	/// <summary>
	/// Base of the edit commands that work on the selection of the focused view.
	/// </summary>
	public abstract class NFocusedViewCommand : NDiagramButtonCommand
	{
		public NFocusedViewCommand(int id, string text, Nevron.UI.WinForm.Controls.NShortcut shortcut) : base((int)DiagramCommandRange.EditCut, id, text, text, shortcut) { }

		public override bool Enabled
		{
			get
			{
				if (m_Commander == null)
					return false;
				NView view = m_Commander.GetFocusedView();
				if (view == null)
					return false;
				return CanRun(view);
			}
		}
		public override void Execute()
		{
			if (m_Commander == null)
				return;
			NView view = m_Commander.GetFocusedView();
			if (view == null)
				return;
			Run(view);
		}

		protected abstract bool CanRun(NView view);
		protected abstract void Run(NView view);
	}
}
