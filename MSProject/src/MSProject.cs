/*
 * Declares managed views of COM interfaces for windows, window collections, calendar years and an
 * event interface. These include Window, Windows, Windows2, Years, Year and _EProjectApp. No
 * member has a managed body: the runtime forwards each call to the underlying COM object, either
 * through IDispatch by DispId or through the vtable for the dual interfaces. Data flows outward
 * from the collections, whose indexers and enumerators hand out Window or Year objects. Each of
 * those objects exposes Application and Parent references back up the object graph. The event
 * interface receives Project, Task, Resource or Assignment objects and, in most members, a by-ref
 * Cancel flag.
 */
namespace MSProject
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    using System.Reflection;
    
    
    /// <summary>
    /// Dispatch-only interface, so every call goes through IDispatch and binds by the DispId on
    /// each member. Declaration order does not matter here, but changing a DispId sends the call to
    /// a different server member. DefaultMember names Caption, which is also the DispId 0 member.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("00020B02-0000-0000-C000-000000000046")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMemberAttribute("Caption")]
    public interface Window
    {
        
        /// <summary>
        /// DispId 0 is the COM default value. A late-bound read or write of the window object
        /// itself, with no member name, lands on Caption.
        /// </summary>
        [DispIdAttribute(0)]
        string Caption
        {
            // InternalCall with MethodCodeType.Runtime means there is no managed code behind this
            // accessor; the CLR marshals the call to the COM object. Every member in this document
            // is declared the same way.
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(0)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(0)]
            set;
        }
        
        /// <summary>
        /// The DispIds are not in declaration order: Visible is 3 while WindowState, declared after
        /// it, is 2. Binding is by number, so reordering these declarations is harmless but
        /// renumbering is not.
        /// </summary>
        [DispIdAttribute(3)]
        bool Visible
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(3)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(3)]
            set;
        }
        
        [DispIdAttribute(2)]
        PjWindowState WindowState
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(2)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(2)]
            set;
        }
        
        /// <summary>
        /// Left, Top, Width and Height use DispIds 4 to 7 in declaration order, and each has both a
        /// getter and a setter.
        /// </summary>
        [DispIdAttribute(4)]
        int Left
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(4)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(4)]
            set;
        }
        
        [DispIdAttribute(5)]
        int Top
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(5)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(5)]
            set;
        }
        
        [DispIdAttribute(6)]
        int Width
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(6)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(6)]
            set;
        }
        
        [DispIdAttribute(7)]
        int Height
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(7)]
            get;
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(7)]
            set;
        }
        
        /// <summary>
        /// Application uses 65524 in every interface in this document. Likewise Parent always uses
        /// 65523 and Count always uses 65525, so those numbers must stay paired with those names.
        /// </summary>
        [DispIdAttribute(65524)]
        Application Application
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(65524)]
            get;
        }
        
        /// <summary>
        /// Parent is marshaled as IDispatch and typed object, so callers get a late-bound
        /// reference. They must cast it or call it dynamically, unlike Year and Years, where Parent
        /// is typed Calendar.
        /// </summary>
        [DispIdAttribute(65523)]
        object Parent
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [DispIdAttribute(65523)]
            get;
        }
        
        /// <summary>
        /// Index comes back as a VARIANT boxed in object, so a caller has to check its runtime type
        /// before unboxing. Year.Index, by contrast, is a plain short.
        /// </summary>
        [DispIdAttribute(65527)]
        object Index
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Struct)]
            [DispIdAttribute(65527)]
            get;
        }
        
        /// <summary>
        /// ActivePane, TopPane and BottomPane are read-only and each returns a Pane interface
        /// pointer, using DispIds 11 to 13.
        /// </summary>
        [DispIdAttribute(11)]
        Pane ActivePane
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(11)]
            get;
        }
        
        [DispIdAttribute(12)]
        Pane TopPane
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(12)]
            get;
        }
        
        [DispIdAttribute(13)]
        Pane BottomPane
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(13)]
            get;
        }
        
        /// <summary>
        /// Close and Activate take no arguments and return nothing; they are invoked by DispIds 9
        /// and 10.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(9)]
        void Close();
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(10)]
        void Activate();
        
        /// <summary>
        /// The return type comes from the mshtml interop assembly, so that assembly must be
        /// referenced for this interface to compile.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(19)]
        [return: MarshalAs(UnmanagedType.Interface)]
        mshtml.IHTMLDocument2 WebBrowserControlWindow();
        
        /// <summary>
        /// FrameName is sent as a VARIANT, so any boxed value can be passed. Which types the server
        /// accepts is decided on the COM side, not here.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(20)]
        [return: MarshalAs(UnmanagedType.Interface)]
        mshtml.IHTMLDocument2 WebBrowserControlFrame([MarshalAs(UnmanagedType.Struct)] object FrameName);
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(21)]
        void Refresh();
    }
    
    /// <summary>
    /// Window collection without IEnumerable, so foreach is not available on it. Callers walk it
    /// with Count and the indexer, or through ActiveWindow.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("00020B03-0000-0000-C000-000000000046")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    public interface Windows
    {
        
        [DispIdAttribute(65524)]
        Application Application
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(65524)]
            get;
        }
        
        [DispIdAttribute(65523)]
        object Parent
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [DispIdAttribute(65523)]
            get;
        }
        
        [DispIdAttribute(51)]
        Window ActiveWindow
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(51)]
            get;
        }
        
        [DispIdAttribute(65525)]
        int Count
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(65525)]
            get;
        }
        
        /// <summary>
        /// The indexer is the DispId 0 default member and takes its key as an [In] VARIANT. An int
        /// or a string both box into the object parameter; what the server accepts is decided on
        /// its side.
        /// </summary>
        [DispIdAttribute(0)]
        Window this[[In()] [MarshalAs(UnmanagedType.Struct)] object Index]
        {
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(0)]
            get;
        }
    }
    
    /// <summary>
    /// Has the same members and DispIds as Windows but a different GUID. It adds IEnumerable, so
    /// managed code can use foreach over the windows.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("00020B05-0000-0000-C000-000000000046")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    public interface Windows2 : System.Collections.IEnumerable
    {
        
        [DispIdAttribute(65524)]
        Application Application
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(65524)]
            get;
        }
        
        [DispIdAttribute(65523)]
        object Parent
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [DispIdAttribute(65523)]
            get;
        }
        
        [DispIdAttribute(51)]
        Window ActiveWindow
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(51)]
            get;
        }
        
        [DispIdAttribute(65525)]
        int Count
        {
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(65525)]
            get;
        }
        
        [DispIdAttribute(0)]
        Window this[[In()] [MarshalAs(UnmanagedType.Struct)] object Index]
        {
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(0)]
            get;
        }
        
        /// <summary>
        /// DispId -4 is the COM new-enum member. The custom marshaler wraps the returned COM
        /// enumerator in a System.Collections.IEnumerator, which is what lets foreach work.
        /// FNonBrowsable only hides the member from type browsers.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(-4)]
        [TypeLibFuncAttribute(TypeLibFuncFlags.FNonBrowsable)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();
    }
    
    /// <summary>
    /// Declared FDual with no InterfaceType attribute, so the CLR treats it as dual and calls
    /// through vtable slots taken from declaration order. Moving, adding or removing a member here
    /// shifts every later slot and sends calls to the wrong native function. Without PreserveSig, a
    /// failing HRESULT is raised as a managed exception instead of being returned.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("000C0C4A-0000-0000-C000-000000000046")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface Years : System.Collections.IEnumerable
    {
        
        /// <summary>
        /// Count is a 16-bit short here, whereas Windows.Count is an int, so it cannot exceed
        /// 32767.
        /// </summary>
        [DispIdAttribute(65525)]
        short Count
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(65525)]
            get;
        }
        
        [DispIdAttribute(65524)]
        Application Application
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(65524)]
            get;
        }
        
        /// <summary>
        /// Parent is strongly typed as Calendar here rather than late-bound object, so no cast is
        /// needed.
        /// </summary>
        [DispIdAttribute(65523)]
        Calendar Parent
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(65523)]
            get;
        }
        
        /// <summary>
        /// GetEnumerator sits between Parent and the indexer; that position is part of the vtable
        /// layout and must be kept. foreach over Years yields the enumerator's items as object.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(-4)]
        [TypeLibFuncAttribute(TypeLibFuncFlags.FNonBrowsable)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();
        
        /// <summary>
        /// The default indexer returns a Year and takes a VARIANT key, in the same way as the
        /// Windows collections.
        /// </summary>
        [DispIdAttribute(0)]
        Year this[[In()] [MarshalAs(UnmanagedType.Struct)] object Index]
        {
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(0)]
            get;
        }
    }
    
    /// <summary>
    /// Dual interface, so declaration order fixes the vtable slots just as in Years. Name, the
    /// DispId 0 member, is also the DefaultMember.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("000C0C4B-0000-0000-C000-000000000046")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    [DefaultMemberAttribute("Name")]
    public interface Year
    {
        
        [DispIdAttribute(1)]
        Calendar Calendar
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(1)]
            get;
        }
        
        /// <summary>
        /// Shift1 to Shift3 use DispIds 2 to 4. Shift4 and Shift5 jump to 11 and 12 and are
        /// declared after Months, and that placement must stay for the vtable order.
        /// </summary>
        [DispIdAttribute(2)]
        Shift Shift1
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(2)]
            get;
        }
        
        [DispIdAttribute(3)]
        Shift Shift2
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(3)]
            get;
        }
        
        [DispIdAttribute(4)]
        Shift Shift3
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(4)]
            get;
        }
        
        /// <summary>
        /// Working is exposed as two methods sharing DispId 5 rather than as a property. The getter
        /// returns bool while the setter takes an object, and a C# property needs one type for both
        /// accessors. No property is declared, so callers call these two methods directly.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialNameAttribute()]
        [DispIdAttribute(5)]
        bool get_Working();
        
        /// <summary>
        /// The new value is marshaled as a VARIANT, so a bool passed in is boxed. What the server
        /// does with other value types is not shown here.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialNameAttribute()]
        [DispIdAttribute(5)]
        void set_Working([In()] [MarshalAs(UnmanagedType.Struct)] object fWorking);
        
        /// <summary>
        /// Default takes no arguments and returns nothing; it is the only plain method on Year.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(6)]
        void Default();
        
        [DispIdAttribute(65525)]
        short Count
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(65525)]
            get;
        }
        
        [DispIdAttribute(65524)]
        Application Application
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(65524)]
            get;
        }
        
        [DispIdAttribute(65523)]
        Calendar Parent
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(65523)]
            get;
        }
        
        /// <summary>
        /// Index is a short here rather than the VARIANT used by Window.Index.
        /// </summary>
        [DispIdAttribute(65527)]
        short Index
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispIdAttribute(65527)]
            get;
        }
        
        /// <summary>
        /// Name is read-only and marshaled as a BSTR. Being DispId 0, it is what a late-bound
        /// caller gets when reading the Year object itself.
        /// </summary>
        [DispIdAttribute(0)]
        string Name
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispIdAttribute(0)]
            get;
        }
        
        /// <summary>
        /// Months returns the next level down, a Months collection, so callers go Years, then Year,
        /// then Months.
        /// </summary>
        [DispIdAttribute(10)]
        Months Months
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(10)]
            get;
        }
        
        [DispIdAttribute(11)]
        Shift Shift4
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(11)]
            get;
        }
        
        [DispIdAttribute(12)]
        Shift Shift5
        {
            [MethodImplAttribute(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispIdAttribute(12)]
            get;
        }
    }
    
    /// <summary>
    /// Hidden dispatch-only interface whose 13 members each receive project objects. Because
    /// binding is by DispId, declaration order is irrelevant: DispIds 2 to 5 are declared after 6
    /// to 14 without effect. Every member is void, and 11 of the 13 carry a ref bool Cancel
    /// parameter.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("7B7597D0-0C9F-11D0-8C43-00A0C904DCD4")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _EProjectApp
    {
        
        /// <summary>
        /// NewProject receives only the Project and has no Cancel parameter, so there is no value
        /// to hand back.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(1)]
        void NewProject([MarshalAs(UnmanagedType.Interface)] Project pj);
        
        /// <summary>
        /// Cancel is passed by reference. A value assigned to it inside the implementation is
        /// marshaled back to the caller when the call returns.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(6)]
        void ProjectBeforeTaskDelete([MarshalAs(UnmanagedType.Interface)] Task tsk, ref bool Cancel);
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(7)]
        void ProjectBeforeResourceDelete([MarshalAs(UnmanagedType.Interface)] Resource res, ref bool Cancel);
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(8)]
        void ProjectBeforeAssignmentDelete([MarshalAs(UnmanagedType.Interface)] Assignment asg, ref bool Cancel);
        
        /// <summary>
        /// Field identifies which task field is involved, as a PjField value. NewVal arrives boxed
        /// in object from a VARIANT, so an implementation must test its runtime type before using
        /// it.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(9)]
        void ProjectBeforeTaskChange([MarshalAs(UnmanagedType.Interface)] Task tsk, PjField Field, [MarshalAs(UnmanagedType.Struct)] object NewVal, ref bool Cancel);
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(10)]
        void ProjectBeforeResourceChange([MarshalAs(UnmanagedType.Interface)] Resource res, PjField Field, [MarshalAs(UnmanagedType.Struct)] object NewVal, ref bool Cancel);
        
        /// <summary>
        /// Assignment changes use PjAssignmentField rather than PjField, so field codes from the
        /// task and resource members do not apply here.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(11)]
        void ProjectBeforeAssignmentChange([MarshalAs(UnmanagedType.Interface)] Assignment asg, PjAssignmentField Field, [MarshalAs(UnmanagedType.Struct)] object NewVal, ref bool Cancel);
        
        /// <summary>
        /// The three "New" members receive the owning Project rather than the item being created,
        /// plus the by-ref Cancel flag.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(12)]
        void ProjectBeforeTaskNew([MarshalAs(UnmanagedType.Interface)] Project pj, ref bool Cancel);
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(13)]
        void ProjectBeforeResourceNew([MarshalAs(UnmanagedType.Interface)] Project pj, ref bool Cancel);
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(14)]
        void ProjectBeforeAssignmentNew([MarshalAs(UnmanagedType.Interface)] Project pj, ref bool Cancel);
        
        /// <summary>
        /// ProjectBeforeClose, ProjectBeforePrint and ProjectBeforeSave carry DispIds 2, 4 and 3,
        /// which are out of sequence with their declaration order.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(2)]
        void ProjectBeforeClose([MarshalAs(UnmanagedType.Interface)] Project pj, ref bool Cancel);
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(4)]
        void ProjectBeforePrint([MarshalAs(UnmanagedType.Interface)] Project pj, ref bool Cancel);
        
        /// <summary>
        /// SaveAsUi is passed by value, so changes to it are not returned to the caller. Only
        /// Cancel travels back.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(3)]
        void ProjectBeforeSave([MarshalAs(UnmanagedType.Interface)] Project pj, bool SaveAsUi, ref bool Cancel);
        
        /// <summary>
        /// ProjectCalculate, DispId 5, receives just the Project and, like NewProject, has no
        /// Cancel parameter.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(5)]
        void ProjectCalculate([MarshalAs(UnmanagedType.Interface)] Project pj);
    }
}
