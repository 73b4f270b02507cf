// Stand-in for the DTM vendor framework: the base of a HART DTM's main object. It keeps the
// installation path and the runtime context that the frame attaches, reads the DTM's description,
// keeps the parameter store, and creates the device functions with their arguments.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using IKS.DTM.FDT.Runtime;
using IKS.DTM.PrivateFunctions;

namespace JALDETO.DtmMainPrototypes
{
    [ComVisible(true), ClassInterface(ClassInterfaceType.None)]
    public class CDtmMainPrototypeHART
    {
        /// <summary>The assembly of the private functions, installed beside the DTM.</summary>
        public const string PrivateFunctionsAssembly = "PrFunc_ha45d001";

        private readonly List<IFunctionArgument[]> m_openArguments = new List<IFunctionArgument[]>();

        public CDtmMainPrototypeHART(string installationPath)
        {
            InstallationPath = installationPath;
            Description = CDtmDescription.Load(Path.Combine(Path.Combine(installationPath, "XMLData"), "DTMDataModel.xml"));
            foreach (CDtmParameter p in Description.Parameters.Values)
                Store.Add(p.Name, new CFunctionArgument
                {
                    Name = p.Name, CommunicationItem = p.Item, DefaultValue = p.Default, Value = p.Default,
                    Unit = p.Unit, Range = p.Range, Comment = p.Comment, TreeItemFlags = (TTreeItemFlags)p.Flags
                });
            Environment = new CAppEnvironment { AppPath = installationPath, Language = "eng", PrivateDialogEnabled = true };
        }

        /// <summary>The folder the DTM was installed to.</summary>
        public string InstallationPath { get; }

        /// <summary>The frame's runtime context; null until the frame attaches one.</summary>
        public CRTContext RTContext { get; private set; }

        public CDtmDescription Description { get; }

        /// <summary>The DTM's parameters by name.</summary>
        public Dictionary<string, CFunctionArgument> Store { get; } = new Dictionary<string, CFunctionArgument>();

        /// <summary>The environment the device functions get.</summary>
        public CAppEnvironment Environment { get; }

        /// <summary>Raised when the device connection changes.</summary>
        public event EventHandler CommunicationChanged;

        /// <summary>Called by the frame once it has a runtime context for this DTM.</summary>
        public void AttachRTContext(CRTContext context)
        {
            RTContext = context;
        }

        /// <summary>Online with the given device connection, or offline with null; the open functions' arguments get or lose their communication items.</summary>
        public void SetCommunication(ICommunication communication)
        {
            Environment.Communication = communication;
            foreach (IFunctionArgument[] args in m_openArguments)
                foreach (IFunctionArgument a in args)
                    if (a is CFunctionArgument f && Store.ContainsKey(f.Name))
                        f.CommunicationItem = ItemOf(Store[f.Name]);
            CommunicationChanged?.Invoke(this, EventArgs.Empty);
        }

        public virtual void AboutDialog()
        {
        }

        /// <summary>Writes the store's values of the device parameters to the device; offline the progress fails at once.</summary>
        public void Download(CompleteDeviceProgress progress)
        {
            if (Environment.Communication == null)
                progress(0, "Device not connected");
            else
                Environment.Communication.writeCompleteDeviceAsync(progress);
        }

        public CDtmFunction GetFunction(string name)
        {
            CDtmFunction function = Description.Functions.Find(f => f.Name == name);
            if (function == null)
                throw new ArgumentException("The DTM has no function " + name);
            return function;
        }

        /// <summary>The function's arguments in index order: copies of the store's parameters, or constants.</summary>
        public IFunctionArgument[] CreateArguments(CDtmFunction function)
        {
            var args = new IFunctionArgument[function.Arguments.Count];
            for (int i = 0; i < args.Length; i++)
            {
                CDtmArgument a = function.Arguments[i];
                if (a.Parameter == "")
                {
                    args[i] = new CFunctionArgument { Value = a.Value };
                    continue;
                }
                CFunctionArgument p = Store[a.Parameter];
                args[i] = new CFunctionArgument
                {
                    Name = p.Name, CommunicationItem = ItemOf(p), DefaultValue = p.DefaultValue, Value = p.Value,
                    Unit = p.Unit, Range = p.Range, Comment = p.Comment, ErrorMessage = p.ErrorMessage,
                    TreeItemFlags = p.TreeItemFlags, ParameterFlags = p.ParameterFlags
                };
            }
            m_openArguments.Add(args);
            return args;
        }

        /// <summary>A parameter's communication item as the functions see it: "" while offline (no device).</summary>
        private string ItemOf(CFunctionArgument p)
        {
            return Environment.Communication == null ? "" : p.CommunicationItem;
        }

        /// <summary>The function is closed: its arguments no longer follow the device.</summary>
        public void ReleaseArguments(IFunctionArgument[] args)
        {
            m_openArguments.Remove(args);
        }

        /// <summary>
        /// Creates the function through the factory its description names (Class.Method of the
        /// private functions), or through the (args, env) constructor of the class it names.
        /// </summary>
        public IExternGUIControl CreateFunction(CDtmFunction function, IFunctionArgument[] args)
        {
            Assembly functions = LoadPrivateFunctions();
            string name = PrivateFunctionsAssembly + "." + function.Factory;
            int dot = name.LastIndexOf('.');
            MethodInfo factory = functions.GetType(name.Substring(0, dot))?.GetMethod(name.Substring(dot + 1), BindingFlags.Public | BindingFlags.Static);
            try
            {
                if (factory != null)
                    return (IExternGUIControl)factory.Invoke(null, new object[] { args, Environment });
                return (IExternGUIControl)Activator.CreateInstance(functions.GetType(name, true), BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance,
                    null, new object[] { args, Environment }, null);
            }
            catch (TargetInvocationException e)
            {
                throw e.InnerException;
            }
        }

        private Assembly LoadPrivateFunctions()
        {
            foreach (Assembly a in AppDomain.CurrentDomain.GetAssemblies())
                if (a.GetName().Name == PrivateFunctionsAssembly)
                    return a;
            return Assembly.LoadFrom(Path.Combine(InstallationPath, PrivateFunctionsAssembly + ".dll"));
        }

        /// <summary>
        /// Takes the values of a function's bound arguments into the store: a changed value is
        /// flagged modified, a value out of its range invalid; the arguments get the store's flags.
        /// Where several arguments are bound to one parameter, the one changed wins and the
        /// others get its value.
        /// </summary>
        public void StoreArguments(CDtmFunction function, IFunctionArgument[] args)
        {
            var changed = new Dictionary<string, string>();
            for (int i = 0; i < args.Length && i < function.Arguments.Count; i++)
            {
                string name = function.Arguments[i].Parameter;
                if (name != "" && args[i] != null && args[i].Value != Store[name].Value && !changed.ContainsKey(name))
                    changed.Add(name, args[i].Value);
            }
            for (int i = 0; i < args.Length && i < function.Arguments.Count; i++)
            {
                string name = function.Arguments[i].Parameter;
                if (name == "" || args[i] == null)
                    continue;
                CFunctionArgument p = Store[name];
                if (changed.ContainsKey(name) && p.Value != changed[name])
                {
                    p.Value = changed[name];
                    p.ParameterFlags |= TParameterFlags.modified;
                }
                if (args[i].Value != p.Value)
                    args[i].Value = p.Value;
                p.TreeItemFlags = args[i].TreeItemFlags;
                CheckRange(p);
                const TParameterFlags hostFlags = TParameterFlags.modified | TParameterFlags.invalid;
                args[i].ParameterFlags = (args[i].ParameterFlags & ~hostFlags) | (p.ParameterFlags & hostFlags);
            }
        }

        /// <summary>The device's value of an item: it goes into the store and into every open function's argument of that item.</summary>
        public void StoreDeviceValue(string item, string value)
        {
            foreach (CFunctionArgument p in Store.Values)
                if (p.CommunicationItem == item)
                {
                    p.Value = value;
                    p.ParameterFlags &= ~TParameterFlags.modified;
                    CheckRange(p);
                }
            foreach (IFunctionArgument[] args in m_openArguments)
                foreach (IFunctionArgument a in args)
                    if (a != null && a.CommunicationItem == item)
                        a.Value = value;
        }

        /// <summary>The store's value of the device item, or null when no parameter has it.</summary>
        public string StoredDeviceValue(string item)
        {
            foreach (CFunctionArgument p in Store.Values)
                if (p.CommunicationItem == item)
                    return p.Value;
            return null;
        }

        private static void CheckRange(CFunctionArgument p)
        {
            if (InRange(p.Value, p.Range))
                p.ParameterFlags &= ~TParameterFlags.invalid;
            else
                p.ParameterFlags |= TParameterFlags.invalid;
        }

        /// <summary>Whether a value lies in a range "lo..hi", or in a comma list of values and spans ("" is unrestricted).</summary>
        public static bool InRange(string value, string range)
        {
            if (string.IsNullOrEmpty(range))
                return true;
            double v;
            if (!double.TryParse(value.Replace(',', '.'), NumberStyles.Float, CultureInfo.InvariantCulture, out v))
                return false;
            foreach (string part in range.Split(','))
            {
                string[] bounds = part.Split(new[] { ".." }, StringSplitOptions.None);
                double lo, hi;
                if (double.TryParse(bounds[0], NumberStyles.Float, CultureInfo.InvariantCulture, out lo) &&
                    double.TryParse(bounds[bounds.Length - 1], NumberStyles.Float, CultureInfo.InvariantCulture, out hi) && v >= lo && v <= hi)
                    return true;
            }
            return false;
        }
    }
}
