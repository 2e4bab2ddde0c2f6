/*
 * Declares two COM-imported dispatchable interfaces through which .NET code calls an external COM
 * object. Its members set display and path options, load pictures, add and remove tools and
 * markings, and pass in mouse-down data. Neither interface has a managed implementation. A caller
 * casts a COM object to one of them, the runtime queries that object for the interface's GUID, and
 * each call is then marshaled to the object. Both interfaces declare the same 22 members in the
 * same order with the same dispatch IDs and differ only in GUID. Strings travel as BSTRs and
 * booleans as VARIANT_BOOLs, and a failing HRESULT surfaces as an exception rather than a return
 * value.
 */
namespace projProfilPicDxf {
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ComImport means the runtime supplies the implementation by forwarding calls to the wrapped
    /// COM object, and the GUID is the interface ID used when a cast queries that object.
    /// FDispatchable marks the interface as reachable through IDispatch. With no InterfaceType
    /// attribute, the runtime treats it as dual, so early-bound calls use vtable slots in
    /// declaration order. Members must therefore not be reordered, inserted between or removed.
    /// ComConversionLoss records that some type-library information did not survive conversion to
    /// this declaration.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.ComConversionLossAttribute()]
    [System.Runtime.InteropServices.Guid("50B7219F-17C4-48FA-8670-F5FFA1D4C712")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface ctrlProfilPicDxf___v0 {
        
        /// <summary>
        /// Getter half of the Mirror property. It carries the same dispatch ID as set_Mirror below,
        /// because a COM property get/put pair shares one ID and is told apart by invoke kind. No
        /// C# property wraps it, so callers invoke it as a method. The VARIANT_BOOL result is
        /// turned into a .NET bool by the marshaler.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027203)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        bool get_Mirror();
        
        /// <summary>
        /// Mirror is the only property here with both a getter and a setter; every other set_
        /// member is write-only from .NET. The value goes by ref with In and Out, so whatever the
        /// object leaves in it is copied back into the caller's variable. On a COM-imported
        /// interface, C# lets the caller omit ref and pass a temporary instead.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027203)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_Mirror(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool p0);
        
        /// <summary>
        /// Write-only BSTR property. Its dispatch ID is one below Mirror's, and each following
        /// setter's ID drops by one more. These numbers must equal the IDs the COM object
        /// publishes, or late-bound calls reach the wrong member. A null C# string is marshaled as
        /// a null BSTR.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027202)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_appPath(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string p0);
        
        /// <summary>
        /// Like set_appPath, this member only writes. .NET code cannot read the value back through
        /// this interface, so a caller that needs it later must keep its own copy. The string is
        /// marshaled as a BSTR both in and out.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027201)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_DxfPath(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string p0);
        
        /// <summary>
        /// Same In/Out BSTR pattern as the two path setters. Because the parameter is ref, the
        /// string the caller passes may be replaced by one the object writes back.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027200)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_ToolCharacter(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string p0);
        
        /// <summary>
        /// Boolean setter marshaled as VARIANT_BOOL. A .NET true arrives as VARIANT_TRUE (-1) and
        /// false as VARIANT_FALSE (0), and the reverse mapping applies to whatever is copied back.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027199)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_WorkWithRotatedToolPic(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool p0);
        
        /// <summary>
        /// Write-only VARIANT_BOOL setter with the same by-ref In/Out marshaling as
        /// set_WorkWithRotatedToolPic.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027198)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_ShowAddDatafields(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool p0);
        
        /// <summary>
        /// Separate VARIANT_BOOL setter next to set_ShowAddDatafields. Each of the two flags is set
        /// on its own, and neither setter touches the other's value on the .NET side.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027197)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_ShowAddDatafieldsAtBottom(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool p0);

        /// <summary>
        /// Unlike the other methods, every parameter here is by value and marked only In, so
        /// nothing is copied back to the caller. The C# defaults (bNr 0, paramName empty, paramVal
        /// 0, the fixed toolColor integer, withGrid true) are compiled into each call site that
        /// leaves them out. Editing a default here therefore only reaches callers once they are
        /// rebuilt. The result is a VARIANT unwrapped to object, so its runtime type depends on
        /// what the object returns.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809502)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object LoadProfilBearbeitungsPicture([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] string Profilname, [System.Runtime.InteropServices.InAttribute()] int bNr = 0, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] string paramName = "", [System.Runtime.InteropServices.InAttribute()] double paramVal = 0, [System.Runtime.InteropServices.InAttribute()] int toolColor = 16711680, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] bool withGrid = true);
        
        /// <summary>
        /// The short is the method's retval. A failing HRESULT throws instead, so the short only
        /// carries what the object reports on success. paramName is In/Out, so the caller's string
        /// may be changed by the call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809503)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ShowProfilWerkzeugParameter([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string paramName);
        
        /// <summary>
        /// withGrid is optional with a declared default of true yet passed by ref. For this
        /// COM-imported interface, C# lets a caller drop the argument, in which case the compiler
        /// passes a temporary holding true. The Profilname variable may come back altered, since it
        /// is In/Out.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809504)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short LoadDXFProfilPicture([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string Profilname, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(true)] [System.Runtime.InteropServices.OutAttribute()] ref bool withGrid);
        
        /// <summary>
        /// tool, yPrePos, zPrePos and depth are required; rot, colour and toolText default to 0, 0
        /// and the empty string. A call passing only the first four therefore sends rot 0, colour 0
        /// and an empty toolText. All seven are In/Out refs, so the caller's variables may hold
        /// values written by the object afterwards.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809505)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short AddDXFToolPicture([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string tool, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref double yPrePos, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref double zPrePos, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref double depth, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0D)] [System.Runtime.InteropServices.OutAttribute()] ref double rot, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0)] [System.Runtime.InteropServices.OutAttribute()] ref int colour, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute("")] [System.Runtime.InteropServices.OutAttribute()] ref string toolText);
        
        /// <summary>
        /// Takes a tool string by In/Out ref, of the same kind as the first argument of
        /// AddDXFToolPicture. It returns a VARIANT, marshaled as UnmanagedType.Struct and unwrapped
        /// to object, rather than the short that the Add methods return.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809506)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object RemoveToolFromPicture([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string tool);

        /// <summary>
        /// Every parameter after marking is optional, so a call may pass the marking string alone.
        /// yPos, zPos, depth and rot default to 0, kind to short 0, colour to 0 and markingText to
        /// the empty string. moveToolPic is optional but, unlike the others, declares no
        /// DefaultParameterValue. All parameters are In/Out refs.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809507)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short AddMarkingToPicture([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string marking, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0D)] [System.Runtime.InteropServices.OutAttribute()] ref double yPos, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0D)] [System.Runtime.InteropServices.OutAttribute()] ref double zPos, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0D)] [System.Runtime.InteropServices.OutAttribute()] ref double depth, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0D)] [System.Runtime.InteropServices.OutAttribute()] ref double rot, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(((short)(0)))] [System.Runtime.InteropServices.OutAttribute()] ref short kind, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string moveToolPic, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0)] [System.Runtime.InteropServices.OutAttribute()] ref int colour, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute("")] [System.Runtime.InteropServices.OutAttribute()] ref string markingText);
        
        /// <summary>
        /// Counterpart in shape to RemoveToolFromPicture: an In/Out BSTR in and a VARIANT result
        /// out, with a failing HRESULT raised as an exception.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809508)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object RemoveMarkingFromPicture([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string marking);

        /// <summary>
        /// Takes no arguments and returns nothing, so any state it changes lives in the COM object.
        /// The load methods also take a withGrid argument.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809509)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ToggleGrid();
        
        /// <summary>
        /// No arguments and no result. If the object fails the call, the runtime's HRESULT check
        /// turns that into an exception in the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809510)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Refresh();
        
        /// <summary>
        /// Parameterless void call. Like Refresh, it reports failure only by exception.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809511)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Clear();

        /// <summary>
        /// The short is marshaled explicitly as I2, a 16-bit integer. The dispatch ID sits outside
        /// the run used by the earlier setters, yet the vtable slot still follows declaration order
        /// after Clear. Dispatch IDs and slot positions are independent.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027241)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_ProfilLage(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.I2)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short p0);
        
        /// <summary>
        /// Declared after set_ProfilLage but carrying a lower dispatch ID. Neither the declaration
        /// order nor the ID can be derived from the other, so both must be kept exactly as the
        /// object expects.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027240)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_ConfigFlag(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.I2)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short p0);
        
        /// <summary>
        /// VARIANT_BOOL setter whose dispatch ID follows set_ProfilLage's by one, although it is
        /// declared after set_ConfigFlag.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027242)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_EditOnOff(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool p0);
        
        /// <summary>
        /// Button and Shift are 16-bit shorts and X and Y 32-bit floats, all with default
        /// marshaling since no MarshalAs is given. Each is an In/Out ref, so the caller passes
        /// variables, and any values the object writes back replace the originals. The dispatch ID
        /// is not consecutive with those of the parameterless methods.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809531)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void MouseDown_Call(
                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short Button, 
                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short Shift, 
                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref float X, 
                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref float Y);
    }

    /// <summary>
    /// Same attributes as the first interface, listed in a different order, which has no effect.
    /// The GUID is different, so a cast to this interface succeeds only if the COM object answers
    /// QueryInterface for this ID, whatever it does for the other. Being a separate .NET type, a
    /// reference of the first interface type is not usable here without a cast.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.Guid("F52F6F72-871A-422F-841D-8CC8C8A06CEE")]
    [System.Runtime.InteropServices.ComConversionLossAttribute()]
    public interface ctrlProfilPicDxf___v1 {
        
        /// <summary>
        /// Same dispatch ID and marshaling as the first interface's get_Mirror. It must stay first
        /// so that it takes the first vtable slot after IDispatch's.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027203)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        bool get_Mirror();
        
        /// <summary>
        /// Shares its dispatch ID with get_Mirror above. The value may be rewritten by the object
        /// because the ref is In/Out.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027203)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_Mirror(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool p0);
        
        /// <summary>
        /// BSTR setter. It must match the first interface's set_appPath in both position and
        /// dispatch ID for the two declarations to stay interchangeable to callers.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027202)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_appPath(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string p0);
        
        /// <summary>
        /// Write-only; there is no get_DxfPath in either interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027201)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_DxfPath(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string p0);
        
        /// <summary>
        /// Same In/Out BSTR marshaling as set_DxfPath above.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027200)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_ToolCharacter(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string p0);
        
        /// <summary>
        /// VARIANT_BOOL setter, -1 for true and 0 for false on the COM side.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027199)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_WorkWithRotatedToolPic(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool p0);
        
        /// <summary>
        /// Write-only flag; its dispatch ID is one above set_ShowAddDatafieldsAtBottom's.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027198)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_ShowAddDatafields(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool p0);
        
        /// <summary>
        /// Last of the descending run of setter dispatch IDs that starts at Mirror.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027197)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_ShowAddDatafieldsAtBottom(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool p0);
        
        /// <summary>
        /// By-value, In-only parameters with call-site defaults. Changing a default affects only
        /// callers rebuilt against it, and nothing is copied back.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809502)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object LoadProfilBearbeitungsPicture([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] string Profilname, [System.Runtime.InteropServices.InAttribute()] int bNr = 0, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] string paramName = "", [System.Runtime.InteropServices.InAttribute()] double paramVal = 0, [System.Runtime.InteropServices.InAttribute()] int toolColor = 16711680, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] bool withGrid = true);
        
        /// <summary>
        /// Returns the short retval on success; failure raises an exception instead of a code.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809503)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ShowProfilWerkzeugParameter([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string paramName);
        
        /// <summary>
        /// An omitted withGrid is sent as true through a compiler-made temporary.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809504)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short LoadDXFProfilPicture([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string Profilname, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(true)] [System.Runtime.InteropServices.OutAttribute()] ref bool withGrid);
        
        /// <summary>
        /// Only the first four arguments are required. The optional rot, colour and toolText
        /// default to 0, 0 and the empty string.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809505)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short AddDXFToolPicture([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string tool, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref double yPrePos, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref double zPrePos, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref double depth, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0D)] [System.Runtime.InteropServices.OutAttribute()] ref double rot, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0)] [System.Runtime.InteropServices.OutAttribute()] ref int colour, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute("")] [System.Runtime.InteropServices.OutAttribute()] ref string toolText);
        
        /// <summary>
        /// The result is a VARIANT unwrapped to object, not a short.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809506)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object RemoveToolFromPicture([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string tool);
        
        /// <summary>
        /// Every argument after marking is optional. moveToolPic alone has no declared default
        /// value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809507)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short AddMarkingToPicture([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string marking, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0D)] [System.Runtime.InteropServices.OutAttribute()] ref double yPos, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0D)] [System.Runtime.InteropServices.OutAttribute()] ref double zPos, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0D)] [System.Runtime.InteropServices.OutAttribute()] ref double depth, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0D)] [System.Runtime.InteropServices.OutAttribute()] ref double rot, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(((short)(0)))] [System.Runtime.InteropServices.OutAttribute()] ref short kind, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string moveToolPic, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(0)] [System.Runtime.InteropServices.OutAttribute()] ref int colour, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute("")] [System.Runtime.InteropServices.OutAttribute()] ref string markingText);
        
        /// <summary>
        /// Takes an In/Out BSTR and returns a VARIANT as object.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809508)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object RemoveMarkingFromPicture([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string marking);
        
        /// <summary>
        /// No arguments or result; the dispatch ID follows RemoveMarkingFromPicture's by one.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809509)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ToggleGrid();
        
        /// <summary>
        /// Parameterless void call; failure appears only as an exception.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809510)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Refresh();
        
        /// <summary>
        /// Last of the consecutive method dispatch IDs, before the later setters.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809511)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Clear();
        
        /// <summary>
        /// Explicit I2 marshaling for the 16-bit value, passed In/Out by ref.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027241)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_ProfilLage(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.I2)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short p0);
        
        /// <summary>
        /// Declared after set_ProfilLage but carries a lower dispatch ID, exactly as in the first
        /// interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027240)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_ConfigFlag(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.I2)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short p0);
        
        /// <summary>
        /// Boolean setter marshaled as VARIANT_BOOL, In/Out by ref.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027242)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialNameAttribute()]
        void set_EditOnOff(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.VariantBool)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool p0);
        
        /// <summary>
        /// Four In/Out refs with default marshaling. As the final member, it occupies the last
        /// vtable slot of this interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809531)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void MouseDown_Call(
                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short Button, 
                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short Shift, 
                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref float X, 
                    [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref float Y);
    }
}
