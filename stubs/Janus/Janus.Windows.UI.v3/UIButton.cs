// Stand-in for the Janus button (Janus.Windows.UI.v3.dll), which no registry serves: a plain Button
// that keeps its visual style.
using System.Windows.Forms;

namespace Janus.Windows.EditControls
{
    public class UIButton : Button
    {
        public Janus.Windows.UI.VisualStyle VisualStyle { get; set; }
    }
}
