/*
 * Exposes COM drawing-entity objects to managed callers and lets managed delegates receive one
 * object's events. The four imported classes have no managed bodies. The runtime binds each extern
 * method to the underlying COM object and converts arguments and results according to the
 * marshaling attributes. DispIds identify the same members for late-bound callers. The sink helper
 * carries calls the other way: the COM side calls its IArcEvents methods, and each one forwards to
 * a public delegate field when that field is set. The helper never assigns those fields after
 * construction, so handlers must be stored from outside before any event can reach managed code.
 */
namespace CADViewLib {
    
    
    /// <summary>
    ///Sink helper is a helper object that provides an implementation for IArcEvents interface.
    ///</summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class IArcEvents_SinkHelper : IArcEvents {
        
        /// <summary>
        /// Handler for the draw event, and null means the event is dropped. It is one multicast
        /// delegate field, so plain assignment replaces any earlier handler, while += adds a
        /// handler alongside the existing ones.
        /// </summary>
        public IArcEvents_OnDrawEventHandler m_OnDrawDelegate;
        
        /// <summary>
        /// Receives the three doubles of the box-point event in the order the COM caller passed
        /// them. The helper does not name, check or convert them.
        /// </summary>
        public IArcEvents_OnBoxPointProcEventHandler m_OnBoxPointProcDelegate;
        
        /// <summary>
        /// Receives the iterate event's argument typed as object and passes it on untouched, so any
        /// cast to a concrete interface is left to the handler.
        /// </summary>
        public IArcEvents_OnIterateEventHandler m_OnIterateDelegate;
        
        /// <summary>
        /// Cookie value, zero after construction. No member of this class reads or changes it, so
        /// it holds whatever number outside code stores there.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// Called from the COM side when the draw event fires. With no handler it returns normally,
        /// so the event source sees success either way. An exception thrown by the handler escapes
        /// this method, and COM interop reports it to the caller as a failure HRESULT.
        /// </summary>
        public void OnDraw() {
            if ((this.m_OnDrawDelegate != null)) {
                this.m_OnDrawDelegate();
                return;
            }
        }
        
        /// <summary>
        /// Forwards the three values unchanged. For example, a call with (1.5, 2.0, 0.0) reaches
        /// the handler as a = 1.5, b = 2.0, c = 0.0, with no rounding or reordering.
        /// </summary>
        public void OnBoxPointProc(double a, double b, double c) {
            if ((this.m_OnBoxPointProcDelegate != null)) {
                this.m_OnBoxPointProcDelegate(a, b, c);
                return;
            }
        }
        
        /// <summary>
        /// Only the delegate is tested for null, not the argument, so a null argument from the COM
        /// side still reaches the handler as null.
        /// </summary>
        public void OnIterate(object a) {
            if ((this.m_OnIterateDelegate != null)) {
                this.m_OnIterateDelegate(a);
                return;
            }
        }
        
        /// <summary>
        /// Internal, so only this assembly can construct a helper. The cookie starts at zero and
        /// every delegate starts null, so events that arrive before handlers are attached are
        /// silently ignored.
        /// </summary>
        internal IArcEvents_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_OnDrawDelegate = null;
            this.m_OnBoxPointProcDelegate = null;
            this.m_OnIterateDelegate = null;
        }
    }
    
    /// <summary>
    ///ArcClass represents Arc Object.
    ///</summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("09EE256C-303E-4B6E-9FFF-3D26E4E94A96")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("CADViewLib.IArcEvents\0\0")]
    public partial class ArcClass : IArc, Arc, IArcEvents_Event {
        
        /// <summary>
        /// InternalCall on an extern member of a ComImport class makes the runtime send the call to
        /// the COM object. The BStr attribute converts the returned COM string into a managed
        /// string. DispId 202 is the identifier a late-bound caller uses for this member.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.InteropServices.DispIdAttribute(202)]
        public virtual extern string EntName();
        
        /// <summary>
        /// The entity travels as a COM interface pointer in the in direction only. If a managed
        /// implementation of Entity is passed, the runtime exposes it to COM through a callable
        /// wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(203)]
        public virtual extern void AddEntity([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity AEntity);
        
        /// <summary>
        /// Takes nothing and returns nothing, so failure reaches the caller only as an exception
        /// raised from the COM method's failure HRESULT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(204)]
        public virtual extern void CreateEntity();
        
        /// <summary>
        /// Has the same shape as CreateEntity: no arguments and no result, and any COM failure
        /// surfaces as a managed exception.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(205)]
        public virtual extern void FreeEntity();
        
        /// <summary>
        /// Under COM interop a bool defaults to VARIANT_BOOL, so both the Full flag and the result
        /// are converted between that form and managed bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(206)]
        public virtual extern bool GetBoxPoints([System.Runtime.InteropServices.InAttribute()] bool Full);
        
        /// <summary>
        /// The double result is blittable and comes back without conversion.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(207)]
        public virtual extern double GetThickness();
        
        /// <summary>
        /// The line type is given as an Entity interface pointer, not as a name or number, and the
        /// In attribute keeps it caller-to-callee only.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(221)]
        public virtual extern void SetLType([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Value);
        
        /// <summary>
        /// Passes a 32-bit integer by value. No range is checked on the managed side, so any limit
        /// is enforced by the COM object, if at all.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(222)]
        public virtual extern void SetLWeight([System.Runtime.InteropServices.InAttribute()] int Value);
        
        /// <summary>
        /// Source is in-only, so whatever the COM side copies from it, nothing is written back into
        /// the managed reference.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(224)]
        public virtual extern void AssignEntity([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Source);
        
        /// <summary>
        /// The Converter goes across as an interface pointer. This member's DispId is 301 here and
        /// in BlockClass but 303 in CADLineClass, so dispatch IDs belong to each interface and
        /// cannot be copied from one class to another.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(301)]
        public virtual extern void Iterate([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Converter AConverter);
        
        /// <summary>
        /// Returns a double directly, under its own DispId 401.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(401)]
        public virtual extern double GetArea();
        
        /// <summary>
        /// SpecialName marks this as the getter of an indexed property. The tagFPoint is returned
        /// by value, so changing the returned struct does not change the object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        [System.Runtime.InteropServices.DispIdAttribute(408)]
        public virtual extern tagFPoint get_Arrows([System.Runtime.InteropServices.InAttribute()] int Index);
        
        /// <summary>
        /// Shares DispId 408 with get_Arrows, because a late-bound getter and setter of one
        /// property share an ID and are told apart by the property-get or property-put invoke flag.
        /// Writing a point back therefore needs this call, not an edit to a struct returned by the
        /// getter.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        [System.Runtime.InteropServices.DispIdAttribute(408)]
        public virtual extern void set_Arrows([System.Runtime.InteropServices.InAttribute()] int Index, [System.Runtime.InteropServices.InAttribute()] tagFPoint Value);
        
        /// <summary>
        /// Only a getter is declared for this indexed property, so through this class the dotted
        /// points can be read but not set.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        [System.Runtime.InteropServices.DispIdAttribute(410)]
        public virtual extern tagFPoint get_DottedPoints([System.Runtime.InteropServices.InAttribute()] int Index);
        
        /// <summary>
        /// Like DottedPoints, this indexed property has a getter here and no setter. Each call
        /// returns a fresh copy of one point for the given index.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        [System.Runtime.InteropServices.DispIdAttribute(418)]
        public virtual extern tagFPoint get_Points([System.Runtime.InteropServices.InAttribute()] int Index);
        
        /// <summary>
        /// Returns a TPolyFaceVertexIndexes struct by value, indexed the same way as the point
        /// properties.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName()]
        [System.Runtime.InteropServices.DispIdAttribute(420)]
        public virtual extern TPolyFaceVertexIndexes get_PolyFaceVertexIndexes([System.Runtime.InteropServices.InAttribute()] int Index);
    }
    
    /// <summary>
    ///AttDefClass represents AttDef Object.
    ///</summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("43F5BAF6-0764-4B61-B0D1-B512804A631F")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("CADViewLib.ITextEvents\0\0")]
    public class AttDefClass : IAttDef, AttDef, ITextEvents_Event {
        
        /// <summary>
        /// AttDefClass repeats the entity members of ArcClass with the same DispIds, and also
        /// declares ITextEvents as its event source, the same one AttribClass uses.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.InteropServices.DispIdAttribute(202)]
        public virtual extern string EntName();
        
        /// <summary>
        /// Same contract as the other AddEntity members: an in-only Entity interface pointer
        /// dispatched under ID 203.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(203)]
        public virtual extern void AddEntity([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity AEntity);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(204)]
        public virtual extern void CreateEntity();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(205)]
        public virtual extern void FreeEntity();
        
        /// <summary>
        /// The Full flag and the result both marshal as VARIANT_BOOL, just as in the other entity
        /// classes.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(206)]
        public virtual extern bool GetBoxPoints([System.Runtime.InteropServices.InAttribute()] bool Full);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(207)]
        public virtual extern double GetThickness();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(221)]
        public virtual extern void SetLType([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Value);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(222)]
        public virtual extern void SetLWeight([System.Runtime.InteropServices.InAttribute()] int Value);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(224)]
        public virtual extern void AssignEntity([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Source);
        
        /// <summary>
        /// The new text is marshaled to a BSTR for the call. A null string crosses as a null BSTR
        /// rather than as an empty one.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(302)]
        public virtual extern void DoNewText([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string ANewText);
        
        /// <summary>
        /// Both points are in/out by reference. The caller's current values are sent, and the COM
        /// method's values replace them on return, so Base and Start must be assigned before the
        /// call, as C# requires for ref arguments.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(303)]
        public virtual extern void GetBase([System.Runtime.InteropServices.InAttribute()] double AWidth, [System.Runtime.InteropServices.InAttribute()] double AHeight, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref tagFPoint Base, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref tagFPoint Start);
        
        /// <summary>
        /// The object is marshaled as a VARIANT in both directions. After the call, its managed
        /// type follows the variant type the COM side stored; for example, a SAFEARRAY variant
        /// comes back as a managed array.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(301)]
        public virtual extern void GetSHXMatrix([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object Matrix);
    }
    
    /// <summary>
    ///AttribClass represents Attrib Object.
    ///</summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("9A6A346C-80BD-4064-AC14-55FCF8A1E254")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("CADViewLib.ITextEvents\0\0")]
    public class AttribClass : IAttrib, Attrib, ITextEvents_Event {
        
        /// <summary>
        /// AttribClass declares the same members and DispIds as AttDefClass, including the
        /// text-specific members 301 to 303.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.InteropServices.DispIdAttribute(202)]
        public virtual extern string EntName();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(203)]
        public virtual extern void AddEntity([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity AEntity);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(204)]
        public virtual extern void CreateEntity();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(205)]
        public virtual extern void FreeEntity();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(206)]
        public virtual extern bool GetBoxPoints([System.Runtime.InteropServices.InAttribute()] bool Full);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(207)]
        public virtual extern double GetThickness();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(221)]
        public virtual extern void SetLType([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Value);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(222)]
        public virtual extern void SetLWeight([System.Runtime.InteropServices.InAttribute()] int Value);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(224)]
        public virtual extern void AssignEntity([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Source);
        
        /// <summary>
        /// The string is converted to a BSTR going in. Nothing is returned, so any effect of the
        /// new text is visible only through later calls.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(302)]
        public virtual extern void DoNewText([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string ANewText);
        
        /// <summary>
        /// Works the same way as GetBase on AttDefClass: two widths go in by value, and Base and
        /// Start are overwritten with the values the COM method writes back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(303)]
        public virtual extern void GetBase([System.Runtime.InteropServices.InAttribute()] double AWidth, [System.Runtime.InteropServices.InAttribute()] double AHeight, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref tagFPoint Base, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref tagFPoint Start);
        
        /// <summary>
        /// DispId 301 means GetSHXMatrix here, while in ArcClass and BlockClass it means Iterate.
        /// This is valid only because each class's IDs are scoped to its own interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(301)]
        public virtual extern void GetSHXMatrix([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object Matrix);
    }
    
    /// <summary>
    ///BlockClass represents Block Object.
    ///</summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("4C9FCC60-6EF8-4F2F-BC6F-4CCD5D6BE4AF")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("CADViewLib.IBlockEvents\0\0")]
    public class BlockClass : IBlock, Block, IBlockEvents_Event {
        
        /// <summary>
        /// BlockClass has the shared entity members plus Iterate. Its event source is IBlockEvents,
        /// not the arc or text events.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.InteropServices.DispIdAttribute(202)]
        public virtual extern string EntName();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(203)]
        public virtual extern void AddEntity([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity AEntity);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(204)]
        public virtual extern void CreateEntity();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(205)]
        public virtual extern void FreeEntity();
        
        /// <summary>
        /// Marshals like the other GetBoxPoints members: both the flag and the result cross as
        /// VARIANT_BOOL.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(206)]
        public virtual extern bool GetBoxPoints([System.Runtime.InteropServices.InAttribute()] bool Full);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(207)]
        public virtual extern double GetThickness();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(221)]
        public virtual extern void SetLType([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Value);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(222)]
        public virtual extern void SetLWeight([System.Runtime.InteropServices.InAttribute()] int Value);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(224)]
        public virtual extern void AssignEntity([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Source);
        
        /// <summary>
        /// Iterate keeps DispId 301 here, the same as in ArcClass, and receives the Converter as an
        /// in-only interface pointer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(301)]
        public virtual extern void Iterate([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Converter AConverter);
    }
    
    /// <summary>
    ///CADLineClass represents CADLine Object.
    ///</summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("775F9F48-ED45-4B9F-8D4F-29FF487978FE")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("CADViewLib.ICADLineEvents\0\0")]
    public class CADLineClass : ICADLine, CADLine, ICADLineEvents_Event {
        
        /// <summary>
        /// CADLineClass repeats the shared entity members under the same IDs 202 to 224, and its
        /// event source is ICADLineEvents.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.InteropServices.DispIdAttribute(202)]
        public virtual extern string EntName();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(203)]
        public virtual extern void AddEntity([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity AEntity);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(204)]
        public virtual extern void CreateEntity();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(205)]
        public virtual extern void FreeEntity();
        
        /// <summary>
        /// Same VARIANT_BOOL conversion of flag and result as the other entity classes.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(206)]
        public virtual extern bool GetBoxPoints([System.Runtime.InteropServices.InAttribute()] bool Full);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(207)]
        public virtual extern double GetThickness();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(221)]
        public virtual extern void SetLType([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Value);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(222)]
        public virtual extern void SetLWeight([System.Runtime.InteropServices.InAttribute()] int Value);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(224)]
        public virtual extern void AssignEntity([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Source);
        
        /// <summary>
        /// Here Iterate is bound to DispId 303 rather than 301, so late-bound code must look the ID
        /// up per class instead of reusing the one from ArcClass or BlockClass.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(303)]
        public virtual extern void Iterate([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)] Converter AConverter);
    }
}
