using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using IKS.DTM.DeviceDTM.Presentation;
using IKS.DTM.FDT.Runtime;

//**********************************************************************************

namespace ha3fd000_1_00
{
    /// <summary>
    /// This class provides the main mechanism for accessing the FDT-Main interface.
    /// </summary>
    /// <remarks>
    /// Its footprint interface is going to be exported as _CDtmMain <see cref="_CDtmMain"/> while
    /// its footprint implementation is going to be exported as CDtmMain <see cref="CDtmMain"/>.
    /// </remarks>
    [ClassInterface(ClassInterfaceType.None), Guid(CDtmMain.ClassId), ComVisible(true), ProgId(CDtmMain.ProgIdId)]
    [Microsoft.VisualBasic.ComClass(CDtmMain.ClassId, CDtmMain.InterfaceId, CDtmMain.EventsId)]
    public class CDtmMain : JALDETO.DtmMainPrototypes.CDtmMainPrototypeHART, CDtmMain._CDtmMain
    {
        /// <summary>
        /// These identifiers are fixed by COM registration; changing any of them makes hosts that
        /// registered the old values fail to find this class.
        /// </summary>
        public const string ClassId = "CDFFFCF1-04E7-451D-BFD9-0C7E0AA0391B";
        public const string InterfaceId = "2C2841B5-F3FE-43CE-93B6-2A3965CD0E07";
        public const string EventsId = "22DE8ED9-8875-4118-A621-51873A5B5C12";
        public const string ProgIdId = "ha3fd000_1_00.CDtmMain";

        #region Constructors
        //******************************************************************************
        /// ----------------------------------------------------------------------
        /// <summary>
        /// Initializes a new instance of the <see cref="CDtmMain"/> class.
        /// </summary>
        /// ----------------------------------------------------------------------
        public CDtmMain()
            : base(GetInstallationPath())
        { }
        //******************************************************************************
        #endregion

        #region Public Methods
        /// ----------------------------------------------------------------------
        /// <summary>
        /// Gets the installation path.
        /// </summary>
        /// <returns>String containing installation path.</returns>
        /// ----------------------------------------------------------------------
        private static string GetInstallationPath()
        {
            // CodeBase is a URI to the file the assembly was loaded from, so the shadow-copy
            // location is avoided; LocalPath turns it into a file system path before the directory
            // is taken.
            System.Uri uri = new System.Uri(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Assembly.CodeBase);
            // Returns only the folder, without the assembly file name, which the base class
            // receives at construction.
            return System.IO.Path.GetDirectoryName(uri.LocalPath);
        }

        //******************************************************************************
        /// ----------------------------------------------------------------------
        /// <summary>
        /// Implements the footprint method _CDtmMain that invokes the AboutDialog.
        /// </summary>
        /// ----------------------------------------------------------------------
        public override void AboutDialog()
        {
            // When no runtime context is present the dialog shows this prefix alone, with no
            // version appended.
            string sVersion = "IKS DTM Version: ";
            if (this.RTContext != null)
            {
                // GetType() yields the runtime type, so a derived class in another assembly would
                // report that assembly's version.
                Version version = (Assembly.GetAssembly(this.GetType())).GetName().Version;
                if (version != null)
                {
                    string sVersionTemp = String.Format("{0}.{1}.{2}.{3}", version.Major, version.Minor, version.Build, version.Revision);
                    sVersion = sVersion + sVersionTemp;
                }//if
                else
                {
                    sVersion = sVersion + "not yet accessible";
                }//else
            }//if
            // The message box is modal and blocks the calling thread until the user closes it.
            MessageBox.Show(sVersion, "About IKS DTM");
        }
        //******************************************************************************
        #endregion

        #region [COM Visible] Footprint interface
        /// ----------------------------------------------------------------------
        /// <summary>
        /// Footprint class acting as contact point to the interface <see cref="CDtmMain"/>.
        /// </summary>
        /// <seealso cref="CDtmMain"/>
        /// ----------------------------------------------------------------------
        [ComVisible(true), Guid(CDtmMain.InterfaceId)]
        public interface _CDtmMain
        {
            /// <summary>
            /// Requests an abouts dialog.
            /// </summary>
            [DispId(1)]
            void AboutDialog();
        }
        #endregion // Footprint interface
    }
}
