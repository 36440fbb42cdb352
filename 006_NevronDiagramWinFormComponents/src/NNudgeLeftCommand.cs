/*
 * Moves the view's selection left by the document's nudge setting in scene units, then refreshes
 * all views; IsEnabled enables the command only when the batch translator allows that move.
 */
using Nevron.GraphicsCore;
using Nevron.Diagram.WinForm.Components;

namespace Nevron.Diagram.WinForm.Components
{
	public class NNudgeLeftCommand : NBatchButtonCommand
	{
		public NNudgeLeftCommand() :
			base(7,129, "Nudge left", "Nudge left")
		{
		}
		
		#region Overrides
		public override void Execute()
		{
			if (this.m_Commander == null)
				return;

			Nevron.Diagram.NDrawingDocument doc		= m_Commander.Document;
			NDrawingView view						= m_Commander.m_View;
			
			if (doc == null || view == null)
				return;
			
			// The setting is divided by the scene-to-device scale, so a setting of 10 at a scale
			// of 2 moves the selection by 5 scene units.
			float nudgeLeft = doc.Settings.NudgeLeft / view.SceneScaleToDeviceX;
			view.Selection.BatchTranslate.Translate(CompassDirection.W, nudgeLeft, false, false);			
			doc.SmartRefreshAllViews();
		}
	
		protected override bool IsEnabled()
		{
			NDrawingView view					= m_Commander.m_View;
			Nevron.Diagram.NDrawingDocument doc	= m_Commander.Document;
			float nudgeLeft = doc.Settings.NudgeLeft / view.SceneScaleToDeviceX;
			return view.Selection.BatchTranslate.CanTranslate(-nudgeLeft, 0, false, false);
		}
		#endregion
	}
}
