// Stand-in for the DTM vendor framework: the user control a DTM's GUI derives from, which
// the frame shows in its window.
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace IKS.DTM.DeviceDTM.Presentation
{
    [ComVisible(true), ClassInterface(ClassInterfaceType.None)]
    public class CDtmActiveXInterface : UserControl
    {
    }
}
