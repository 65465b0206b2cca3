// Stand-in for the layout references of Janus.Windows.Common.v3.dll, which no registry serves. A
// reference keeps the path and the object that the designer code hands it; nothing reads them.

namespace Janus.Windows.Common.Layouts
{
    public class JanusLayoutReference
    {
        public JanusLayoutReference(string path)
        {
            Path = path;
        }

        public string Path { get; private set; }

        public object Instance { get; set; }
    }
}
