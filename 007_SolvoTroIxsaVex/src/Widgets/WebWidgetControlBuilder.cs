/*
 * Empty ControlBuilder subclass attached to VBWidgetWeb, keeping the default markup parsing.
 */
namespace SolvoTro.IxsaVex.Widgets {
    
    
    public class WebWidgetControlBuilder : System.Web.UI.ControlBuilder {
        
        public WebWidgetControlBuilder() {
        }
    }
}
