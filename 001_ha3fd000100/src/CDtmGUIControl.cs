using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Reflection;
using IKS.DTM.DeviceDTM.Presentation;
using IKS.DTM.FDT.Runtime;

namespace ha3fd000_1_00
{
	//**********************************************************************************
	/// <summary>
	/// This class provides the main mechanism for accessing the GUI.
	/// 
	/// Its footprint interface is going to be exported as _CDtmGUIControl while 
	/// its footprint implementation is going to be exported as CDtmGUIControl.
	/// </summary>
	[ComVisible(true), Guid(CDtmGUIControl.ClassId), ProgId(CDtmGUIControl.ProgIdId),
	ClassInterface(ClassInterfaceType.None)]
	[Microsoft.VisualBasic.ComClass(CDtmGUIControl.ClassId, CDtmGUIControl.InterfaceId, CDtmGUIControl.EventsId)]
	public class CDtmGUIControl: CDtmActiveXInterface, CDtmGUIControl._CDtmGUIControl
	{
		/// <summary>
		/// These identifiers are fixed by COM registration; changing them breaks hosts that
		/// registered the previous values.
		/// </summary>
		public const string ClassId = "5F6C635A-E923-4757-83E6-8568586DC1CB";
		public const string InterfaceId = "67B03750-C2BD-4E84-82BD-A776F5CCCB2D";
		public const string EventsId = "4D88AE97-D925-4BDD-9CA1-604D092640A6";
		public const string ProgIdId = "ha3fd000_1_00.CDtmGUIControl";
		
		//******************************************************************************
		/// <summary>
		/// Public Constructor.
		/// </summary>
		/// <remarks>
		/// Initializes an instance of the <see cref="CDtmGUIControl"/> class.
		/// </remarks>
		public CDtmGUIControl()
		{
			// This call is required by the Win Form Designer.
			InitializeComponent();
		}
		//******************************************************************************
		#region Footprint interface
		/// <summary>
		/// Footprint class acting as contact point to the interface <see cref="CDtmGUIControl"/>.
		/// </summary>
		/// <seealso cref="CDtmGUIControl"/>
		[ComVisible(true), Guid(CDtmGUIControl.InterfaceId)]
		public interface _CDtmGUIControl
		{
			/// <summary>
			/// Handles property assembly name.
			/// </summary>
			/// <returns> String containing assembly name. </returns>
			[DispId(1)]
			string AssemblyName { [DispId(1)] get;}
		}
		#endregion // Footprint interface
		//******************************************************************************

		#region General

		#region Component Designer generated code
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only managed components are released, and only on explicit disposal; during
			// finalization the other objects may already be collected.
			if( disposing && components != null )
			{
				components.Dispose();
			}
			// The base call must run on both paths so the control's own handles are released.
			base.Dispose( disposing );
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			//
			// CDtmGUIControl
			//
			this.Name = "CDtmGUIControl";
			this.Size = new System.Drawing.Size(776, 640);
		}
		#endregion
		//******************************************************************************
		/// <summary>
		/// Gets name of assembly.
		/// </summary>
		/// <returns>Name of Assembly containing this class.</returns>
		public string AssemblyName
		{
			get
			{
				// Returns the full display name, including version, culture and public key token,
				// not just the short name.
				return System.Reflection.Assembly.GetExecutingAssembly().ToString();
			}
		}
		//******************************************************************************
		[ComRegisterFunction]
		public static void RegisterFunction(Type t)
		{
			// Runs during COM registration, for example via regasm, and adds this control's type
			// to the framework runtime as a client protocol.
			IKS.DTM.FDT.Runtime.CRTRegisterServices.Register(t, IKS.DTM.FDT.Runtime.CRTRegisterServices.RTCommProtocolId.ClientProtocol);

		}
		//******************************************************************************
		[ComUnregisterFunction]
		public static void UnregisterFunction(Type t)
		{
			// Runs during COM unregistration and is expected to undo what the register function
			// added for the same type.
			IKS.DTM.FDT.Runtime.CRTRegisterServices.Unregister(t);
		}
		//******************************************************************************
		#endregion
	}
}
