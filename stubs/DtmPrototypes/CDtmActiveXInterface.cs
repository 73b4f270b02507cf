// Stand-in for the DTM vendor framework: the user control a DTM's GUI derives from, which the
// frame shows in its window. It offers the DTM's functions as a menu, opens the chosen one inside
// itself and runs the update cycle between the open function and the DTM's parameter store.
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using IKS.DTM.PrivateFunctions;
using JALDETO.DtmMainPrototypes;

namespace IKS.DTM.DeviceDTM.Presentation
{
    [ComVisible(true), ClassInterface(ClassInterfaceType.None)]
    public class CDtmActiveXInterface : UserControl
    {
        private readonly MenuStrip m_menu = new MenuStrip();
        private readonly ToolStripMenuItem m_functions = new ToolStripMenuItem("Functions");
        private readonly Panel m_host = new Panel { Dock = DockStyle.Fill, AutoScroll = true };
        private CDtmMainPrototypeHART m_dtm;
        private CDtmFunction m_function;
        private IFunctionArgument[] m_args;

        public CDtmActiveXInterface()
        {
            m_menu.Items.Add(m_functions);
            Controls.Add(m_host);
            Controls.Add(m_menu);
        }

        /// <summary>The function open inside the control, or null.</summary>
        public IExternGUIControl OpenedFunction { get; private set; }

        /// <summary>The DTM whose functions the control offers.</summary>
        public void SetDtm(CDtmMainPrototypeHART dtm)
        {
            m_dtm = dtm;
            m_functions.DropDownItems.Clear();
            foreach (CDtmFunction function in dtm.Description.Functions)
            {
                string name = function.Name;
                m_functions.DropDownItems.Add(name, null, (s, e) => Run(() => OpenFunction(name)));
            }
            m_functions.DropDownItems.Add(new ToolStripSeparator());
            m_functions.DropDownItems.Add("Close function", null, (s, e) => Run(() => CloseFunction()));
            dtm.CommunicationChanged += (s, e) => OpenedFunction?.UpdateDataToExternalControl(m_args, m_dtm.Environment);
        }

        /// <summary>The menu's entries, in order.</summary>
        public ToolStripItemCollection FunctionMenu => m_functions.DropDownItems;

        private static void Run(Action action)
        {
            try
            {
                action();
            }
            catch (Exception e)
            {
                MessageBox.Show(e.ToString(), "DTM function");
            }
        }

        /// <summary>Closes the open function (if it agrees) and opens the named one with its arguments.</summary>
        public IExternGUIControl OpenFunction(string name)
        {
            if (!CloseFunction())
                return null;
            CDtmFunction function = m_dtm.GetFunction(name);
            IFunctionArgument[] args = m_dtm.CreateArguments(function);
            IExternGUIControl opened = m_dtm.CreateFunction(function, args);
            if (opened == null)
            {
                m_dtm.ReleaseArguments(args);
                return null;
            }
            m_function = function;
            m_args = args;
            OpenedFunction = opened;
            opened.ExternControl.Dock = DockStyle.Fill;
            m_host.Controls.Add(opened.ExternControl);
            opened.updateDataEvent += OnUpdateData;
            opened.UpdateDataToExternalControl(args, m_dtm.Environment);
            return opened;
        }

        /// <summary>Asks the open function to close; it stays open when it says no.</summary>
        public bool CloseFunction()
        {
            IExternGUIControl opened = OpenedFunction;
            if (opened == null)
                return true;
            if (!opened.Close())
                return false;
            opened.updateDataEvent -= OnUpdateData;
            m_host.Controls.Remove(opened.ExternControl);
            m_dtm.ReleaseArguments(m_args);
            OpenedFunction = null;
            return true;
        }

        /// <summary>The function has new values: they go into the store, and the store's state back to the function.</summary>
        private void OnUpdateData(object sender, EventArgs e)
        {
            IExternGUIControl opened = OpenedFunction;
            opened.UpdateDataFromExternalControl(m_args, m_dtm.Environment);
            m_dtm.StoreArguments(m_function, m_args);
            opened.UpdateDataToExternalControl(m_args, m_dtm.Environment);
        }
    }
}
