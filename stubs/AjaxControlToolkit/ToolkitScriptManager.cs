// Stands in for AjaxControlToolkit.ToolkitScriptManager, the toolkit's ScriptManager (which also
// combined the toolkit's scripts); with no toolkit scripts here it is the framework's ScriptManager.
using System.Web.UI;

namespace AjaxControlToolkit
{
    public class ToolkitScriptManager : ScriptManager
    {
    }
}
