// Stand-in for the DTM vendor framework: the base of a HART DTM's main object. It keeps the
// installation path and the runtime context that the frame attaches, reads the DTM's description,
// keeps the parameter store, creates the device functions with their arguments, and calls the
// description's hooks when it connects, reads, writes and changes its parameters.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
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

        // The store's parameters changed since the last Settle: the ones whose
        // Change hooks are still to run, and all whose state goes out to the open functions.
        private readonly Queue<string> m_changes = new Queue<string>();
        private readonly HashSet<string> m_touched = new HashSet<string>();

        // The connect in progress: its hooks still to call, the parameter being read for the next.
        private ICommunication m_connection;
        private Queue<CDtmHook> m_connecting;
        private string m_connectRead;

        public CDtmMainPrototypeHART(string installationPath)
        {
            InstallationPath = installationPath;
            Environment = new CAppEnvironment { AppPath = installationPath, Language = "eng", PrivateDialogEnabled = true };
            Description = CDtmDescription.Load(Path.Combine(Path.Combine(installationPath, "XMLData"), "DTMDataModel.xml"), Environment.Language);
            foreach (CDtmParameter p in Description.Parameters.Values)
                Store.Add(p.Name, new CFunctionArgument
                {
                    Name = p.Name, CommunicationItem = p.Item, DefaultValue = p.Default, Value = p.Default,
                    Unit = p.Unit, Range = p.Range, Comment = p.Comment, TreeItemFlags = (TTreeItemFlags)p.Flags
                });
            Settle();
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

        /// <summary>The function's arguments in index order: copies of the store's parameters (their ranges and defaults computed now), or constants.</summary>
        public IFunctionArgument[] CreateArguments(CDtmFunction function)
        {
            Settle();
            IFunctionArgument[] args = NewArguments(function);
            m_openArguments.Add(args);
            return args;
        }

        private IFunctionArgument[] NewArguments(CDtmFunction function)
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
            MethodInfo factory = FindMethod(function.Factory);
            try
            {
                if (factory != null)
                    return (IExternGUIControl)factory.Invoke(null, new object[] { args, Environment });
                return (IExternGUIControl)Activator.CreateInstance(LoadPrivateFunctions().GetType(PrivateFunctionsAssembly + "." + function.Factory, true),
                    BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance, null, new object[] { args, Environment }, null);
            }
            catch (TargetInvocationException e)
            {
                throw e.InnerException;
            }
        }

        /// <summary>The public static Class.Method of the private functions, or null.</summary>
        private MethodInfo FindMethod(string classMethod)
        {
            string name = PrivateFunctionsAssembly + "." + classMethod;
            int dot = name.LastIndexOf('.');
            return LoadPrivateFunctions().GetType(name.Substring(0, dot))?.GetMethod(name.Substring(dot + 1), BindingFlags.Public | BindingFlags.Static);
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
        /// flagged modified (and its Change hooks are called), a value out of its range invalid;
        /// the arguments get the store's flags. Where several arguments are bound to one
        /// parameter, the one changed wins and the others get its value.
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
                    SetValue(p, changed[name]);
                    p.ParameterFlags |= TParameterFlags.modified;
                }
                if (args[i].Value != p.Value)
                    args[i].Value = p.Value;
                p.TreeItemFlags = args[i].TreeItemFlags;
            }
            Settle();
            for (int i = 0; i < args.Length && i < function.Arguments.Count; i++)
            {
                string name = function.Arguments[i].Parameter;
                if (name == "" || args[i] == null)
                    continue;
                CFunctionArgument p = Store[name];
                CheckRange(p);
                args[i].ParameterFlags = WithHostFlags(args[i].ParameterFlags, p);
            }
        }

        /// <summary>
        /// The device's value of an item: it goes into the store and into every open function's
        /// argument of that item; then the Read hooks of its parameters are called.
        /// </summary>
        public void StoreDeviceValue(string item, string value)
        {
            var read = new List<CFunctionArgument>();
            foreach (CFunctionArgument p in Store.Values)
                if (p.CommunicationItem == item)
                {
                    SetValue(p, value);
                    p.ParameterFlags &= ~TParameterFlags.modified;
                    CheckRange(p);
                    read.Add(p);
                }
            foreach (IFunctionArgument[] args in m_openArguments)
                foreach (IFunctionArgument a in args)
                    if (a != null && a.CommunicationItem == item)
                        a.Value = value;
            foreach (CFunctionArgument p in read)
                foreach (CDtmHook hook in Hooks("Read", p.Name))
                    CallHook(hook, null, null);
            Settle();
        }

        /// <summary>
        /// Before the functions' writes: whether each item may be sent, by the Write hooks of its
        /// parameters and those of every item, in order, each seeing the values being written.
        /// </summary>
        public bool[] WriteAllowed(string[] items, string[] values)
        {
            var allowed = new bool[items.Length];
            for (int i = 0; i < items.Length; i++)
            {
                allowed[i] = true;
                foreach (CDtmHook hook in Description.Hooks)
                    if (hook.Moment == "Write" && (hook.Parameter == "" || Store[hook.Parameter].CommunicationItem == items[i]) &&
                        Equals(CallHook(hook, items, values), false))
                    {
                        allowed[i] = false;
                        break;
                    }
            }
            Settle();
            return allowed;
        }

        /// <summary>
        /// The frame goes online: with the connection set and CurrentAction ca_Connect, the Connect
        /// hooks are called in order, each after the parameter it concerns was read from the device.
        /// A hook that says no, or a read that fails, ends the connect offline.
        /// </summary>
        public void Connect(ICommunication communication)
        {
            Environment.CurrentAction = TCurrentAction.ca_Connect;
            m_connecting = new Queue<CDtmHook>(Description.Hooks.FindAll(h => h.Moment == "Connect"));
            m_connection = communication;
            SetCommunication(communication);
            communication.ReadAsyncEvent += OnConnectRead;
            communication.ErrorAsyncEvent += OnConnectError;
            ConnectStep();
        }

        public void Disconnect()
        {
            if (m_connecting != null)
                EndConnect(false);
            else
                SetCommunication(null);
        }

        private void ConnectStep()
        {
            while (m_connecting.Count > 0)
            {
                CDtmHook hook = m_connecting.Peek();
                if (hook.Parameter != "" && m_connectRead == null)
                {
                    m_connectRead = hook.Parameter;
                    m_connection.readAsyncGroup(new[] { Store[hook.Parameter].CommunicationItem });
                    return;
                }
                m_connectRead = null;
                m_connecting.Dequeue();
                bool refused = Equals(CallHook(hook, null, null), false);
                Settle();
                if (refused)
                {
                    EndConnect(false);
                    return;
                }
            }
            EndConnect(true);
        }

        private void OnConnectRead(IReadItemEventArgs e)
        {
            if (m_connectRead != null && e.Item == Store[m_connectRead].CommunicationItem)
            {
                Store[m_connectRead].ErrorMessage = e.ResponseCodeText;
                ConnectStep();
            }
        }

        private void OnConnectError(ICommunicationItemEventArgs e)
        {
            if (m_connectRead != null && e.Item == Store[m_connectRead].CommunicationItem)
            {
                Store[m_connectRead].ErrorMessage = e.ResponseCodeText;
                Environment.ShowMessage(e.ResponseCodeText, m_connectRead, System.Windows.Forms.MessageBoxButtons.OK,
                    System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button1);
                EndConnect(false);
            }
        }

        private void EndConnect(bool online)
        {
            m_connection.ReadAsyncEvent -= OnConnectRead;
            m_connection.ErrorAsyncEvent -= OnConnectError;
            m_connecting = null;
            m_connectRead = null;
            Environment.CurrentAction = TCurrentAction.ca_None;
            if (!online)
                SetCommunication(null);
        }

        private List<CDtmHook> Hooks(string moment, string parameter)
        {
            return Description.Hooks.FindAll(h => h.Moment == moment && h.Parameter == parameter);
        }

        /// <summary>
        /// Calls the hook with its arguments from the store (those of the given items holding the
        /// values given) and takes back what it changed in them; returns what it returned.
        /// </summary>
        private object CallHook(CDtmHook hook, string[] items, string[] values)
        {
            IFunctionArgument[] args = NewArguments(hook);
            var before = new string[args.Length];
            var flags = new TTreeItemFlags[args.Length];
            for (int i = 0; i < args.Length; i++)
            {
                int written = items == null || args[i].CommunicationItem == "" ? -1 : Array.IndexOf(items, args[i].CommunicationItem);
                if (written >= 0)
                    args[i].Value = values[written];
                before[i] = args[i].Value;
                flags[i] = args[i].TreeItemFlags;
            }
            object result;
            try
            {
                result = FindMethod(hook.Factory).Invoke(null, new object[] { args, Environment });
            }
            catch (TargetInvocationException e)
            {
                throw e.InnerException;
            }
            for (int i = 0; i < args.Length; i++)
            {
                string name = hook.Arguments[i].Parameter;
                if (name == "")
                    continue;
                if (args[i].Value != before[i])
                    SetValue(Store[name], args[i].Value);
                if (args[i].TreeItemFlags != flags[i])
                {
                    Store[name].TreeItemFlags = args[i].TreeItemFlags;
                    m_touched.Add(name);
                }
            }
            return result;
        }

        private void SetValue(CFunctionArgument p, string value)
        {
            if (p.Value == value)
                return;
            p.Value = value;
            m_changes.Enqueue(p.Name);
            m_touched.Add(p.Name);
        }

        /// <summary>
        /// Calls the Change hooks of each changed parameter once, computes the ranges, defaults, values and units of the description, and hands
        /// what changed to the open functions.
        /// </summary>
        private void Settle()
        {
            var changed = new HashSet<string>();
            while (m_changes.Count > 0)
            {
                string name = m_changes.Dequeue();
                if (changed.Add(name))
                    foreach (CDtmHook hook in Hooks("Change", name))
                        CallHook(hook, null, null);
            }
            foreach (CDtmHook hook in Description.Hooks)
            {
                if (hook.Moment != "Range" && hook.Moment != "Default" && hook.Moment != "Value")
                    continue;
                var text = CallHook(hook, null, null) as string;
                CFunctionArgument p = Store[hook.Parameter];
                if (text == null || text == (hook.Moment == "Range" ? p.Range : hook.Moment == "Default" ? p.DefaultValue : p.Value))
                    continue;
                if (hook.Moment == "Range")
                    p.Range = text;
                else if (hook.Moment == "Default")
                    p.DefaultValue = text;
                else
                    p.Value = text;
                m_touched.Add(p.Name);
            }
            foreach (CDtmParameter d in Description.Parameters.Values)
            {
                string unit = UnitText(d.Unit);
                if (unit != Store[d.Name].Unit)
                {
                    Store[d.Name].Unit = unit;
                    m_touched.Add(d.Name);
                }
            }
            foreach (string name in m_touched)
            {
                CFunctionArgument p = Store[name];
                CheckRange(p);
                foreach (IFunctionArgument[] args in m_openArguments)
                    foreach (IFunctionArgument a in args)
                    {
                        var open = a as CFunctionArgument;
                        if (open == null || open.Name != name)
                            continue;
                        open.Value = p.Value;
                        open.Range = p.Range;
                        open.Unit = p.Unit;
                        open.DefaultValue = p.DefaultValue;
                        open.TreeItemFlags = p.TreeItemFlags;
                        open.ParameterFlags = WithHostFlags(open.ParameterFlags, p);
                    }
            }
            m_touched.Clear();
        }

        /// <summary>
        /// A unit of the description as the functions see it: "{Table:Parameter}" and what follows is the name that the value
        /// list Table gives Parameter's value, then the rest ("{LengthUnitTable:Length unit}/min" reads "cm/min" with Length
        /// unit 48); any other unit stands as it is.
        /// </summary>
        private string UnitText(string unit)
        {
            Match governed = Regex.Match(unit, @"^\{(\w+):([^}]+)\}");
            if (!governed.Success)
                return unit;
            string name;
            Description.ValueLists[governed.Groups[1].Value].TryGetValue(Store[governed.Groups[2].Value].Value, out name);
            return name + unit.Substring(governed.Length);
        }

        /// <summary>The store's value of the device item, or null when no parameter has it.</summary>
        public string StoredDeviceValue(string item)
        {
            foreach (CFunctionArgument p in Store.Values)
                if (p.CommunicationItem == item)
                    return p.Value;
            return null;
        }

        /// <summary>An argument's flags with the store's modified and invalid flags of its parameter; its other flags are its own.</summary>
        private static TParameterFlags WithHostFlags(TParameterFlags own, CFunctionArgument p)
        {
            const TParameterFlags hostFlags = TParameterFlags.modified | TParameterFlags.invalid;
            return (own & ~hostFlags) | (p.ParameterFlags & hostFlags);
        }

        /// <summary>A value is invalid out of its range, and where the parameter's Format is numeric (a C format of a number), when it is no number.</summary>
        private void CheckRange(CFunctionArgument p)
        {
            if (InRange(p.Value, p.Range) && (!Regex.IsMatch(Description.Parameters[p.Name].Format, "%[-+ #0-9.]*l?[diufeEgGxX]") || IsNumber(p.Value, out _)))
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
            if (!IsNumber(value, out v))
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

        private static bool IsNumber(string value, out double number)
        {
            return double.TryParse(value.Replace(',', '.'), NumberStyles.Float, CultureInfo.InvariantCulture, out number);
        }
    }
}
