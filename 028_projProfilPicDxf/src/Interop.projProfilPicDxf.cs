/*
 * Declares a hidden COM interface for a control whose members are named for setting paths and
 * display flags, loading a profile picture, adding and removing tool and marking overlays,
 * toggling a grid, refreshing or clearing, and forwarding mouse input. Each call is dispatched to
 * the COM object by its DispId, and no member has a managed body. Most arguments are in/out by
 * reference, so the COM side may write values back into the caller's variables.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace projProfilPicDxf
{
	/// <summary>
	/// ComImport binds this interface to an existing COM type through the Guid below, so the Guid
	/// and the DispIds must match that type or casts and calls will fail.
	/// </summary>
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[Guid("5DDF5327-B231-426D-80A6-235361EE9A94")]
	[ComConversionLoss]
	public interface ctrlProfilPicDxf___v2
	{
		/// <summary>
		/// The getter and setter share one DispId because they are the get and put halves of a
		/// single dispatch property.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027203)]
		bool get_Mirror();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027203)]
		void set_Mirror([In][Out] ref bool p0);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027202)]
		void set_appPath([MarshalAs(UnmanagedType.BStr)][In][Out] ref string p0);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027201)]
		void set_DxfPath([MarshalAs(UnmanagedType.BStr)][In][Out] ref string p0);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027200)]
		void set_ToolCharacter([MarshalAs(UnmanagedType.BStr)][In][Out] ref string p0);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027199)]
		void set_WorkWithRotatedToolPic([In][Out] ref bool p0);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027198)]
		void set_ShowAddDatafields([In][Out] ref bool p0);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027197)]
		void set_ShowAddDatafieldsAtBottom([In][Out] ref bool p0);

		/// <summary>
		/// Marshalling the return as Struct makes it a VARIANT, so the object may hold whatever
		/// variant type the COM side returns. These parameters are by value, so C# callers can omit
		/// them and get the defaults shown.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809502)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object LoadProfilBearbeitungsPicture([MarshalAs(UnmanagedType.BStr)][In] string Profilname, [In] int bNr = 0, [MarshalAs(UnmanagedType.BStr)][In] string paramName = "", [In] double paramVal = 0.0, [In] int toolColor = 16711680, [In] bool withGrid = true);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809503)]
		short ShowProfilWerkzeugParameter([MarshalAs(UnmanagedType.BStr)][In][Out] ref string paramName);

		/// <summary>
		/// Because withGrid is by reference, a C# caller must pass a variable even though the
		/// parameter declares a default of true.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809504)]
		short LoadDXFProfilPicture([MarshalAs(UnmanagedType.BStr)][In][Out] ref string Profilname, [Optional][DefaultParameterValue(true)][In][Out] ref bool withGrid);

		/// <summary>
		/// tool, yPrePos, zPrePos and depth have no default, so callers must always pass them. rot,
		/// colour and toolText are optional.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809505)]
		short AddDXFToolPicture([MarshalAs(UnmanagedType.BStr)][In][Out] ref string tool, [In][Out] ref double yPrePos, [In][Out] ref double zPrePos, [In][Out] ref double depth, [Optional][DefaultParameterValue(0.0)][In][Out] ref double rot, [Optional][DefaultParameterValue(0)][In][Out] ref int colour, [Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)][In][Out] ref string toolText);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809506)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object RemoveToolFromPicture([MarshalAs(UnmanagedType.BStr)][In][Out] ref string tool);

		/// <summary>
		/// moveToolPic is marked Optional but declares no default value, unlike the other optional
		/// parameters here.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809507)]
		short AddMarkingToPicture([MarshalAs(UnmanagedType.BStr)][In][Out] ref string marking, [Optional][DefaultParameterValue(0.0)][In][Out] ref double yPos, [Optional][DefaultParameterValue(0.0)][In][Out] ref double zPos, [Optional][DefaultParameterValue(0.0)][In][Out] ref double depth, [Optional][DefaultParameterValue(0.0)][In][Out] ref double rot, [Optional][DefaultParameterValue((short)0)][In][Out] ref short kind, [MarshalAs(UnmanagedType.BStr)][In][Out][Optional] ref string moveToolPic, [Optional][DefaultParameterValue(0)][In][Out] ref int colour, [Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)][In][Out] ref string markingText);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809508)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object RemoveMarkingFromPicture([MarshalAs(UnmanagedType.BStr)][In][Out] ref string marking);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809509)]
		void ToggleGrid();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809510)]
		void Refresh();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809511)]
		void Clear();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027241)]
		void set_ProfilLage([In][Out] ref short p0);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027240)]
		void set_ConfigFlag([In][Out] ref short p0);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027242)]
		void set_EditOnOff([In][Out] ref bool p0);

		/// <summary>
		/// Passes mouse button, shift state and coordinates to the control by reference.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809531)]
		void MouseDown_Call([In][Out] ref short Button, [In][Out] ref short Shift, [In][Out] ref float X, [In][Out] ref float Y);
	}
}
