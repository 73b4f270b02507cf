// Stand-in for the DTM vendor framework: the base of a HART DTM's main object.
// It keeps the installation path and the runtime context that the frame attaches.
using System.Runtime.InteropServices;
using IKS.DTM.FDT.Runtime;

namespace JALDETO.DtmMainPrototypes
{
    [ComVisible(true), ClassInterface(ClassInterfaceType.None)]
    public class CDtmMainPrototypeHART
    {
        public CDtmMainPrototypeHART(string installationPath)
        {
            InstallationPath = installationPath;
        }

        /// <summary>The folder the DTM was installed to.</summary>
        public string InstallationPath { get; }

        /// <summary>The frame's runtime context; null until the frame attaches one.</summary>
        public CRTContext RTContext { get; private set; }

        /// <summary>Called by the frame once it has a runtime context for this DTM.</summary>
        public void AttachRTContext(CRTContext context)
        {
            RTContext = context;
        }

        public virtual void AboutDialog()
        {
        }
    }
}
