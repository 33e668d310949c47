/*
 * Declares the managed side of COM event wiring for a Project application: delegate types whose
 * signatures mirror event callbacks, and one dispatch interface for document-level events. Every
 * delegate is marked ComVisible(false), so it is hidden from COM and used only by managed
 * subscribers. COM object arguments are marshaled as interface pointers, and loosely typed values
 * are marshaled as VARIANTs that arrive as object. The _EProjectDoc interface is tied to its COM
 * counterpart by Guid and DispIds. The _EProjectDoc_ delegates at the end line up one per method
 * with that interface.
 */
namespace MSProject
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// SaveAsUi arrives by value while Cancel is passed by reference, so only Cancel can carry a
    /// value set by the handler back to the code raising the event.
    /// </summary>
    [ComVisible(false)]
    public delegate void _EProjectApp2_ProjectBeforeSaveEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj, bool SaveAsUi, ref bool Cancel);
    
    /// <summary>
    /// Unlike the ProjectBeforeTaskChange form below, this variant has no by-reference parameter.
    /// Its fourth argument is an EventInfo interface, so anything the handler reports back can only
    /// go through members of that object.
    /// </summary>
    [ComVisible(false)]
    public delegate void _EProjectApp2_ProjectBeforeTaskChange2EventHandler([MarshalAs(UnmanagedType.Interface)] Task tsk, PjField Field, [MarshalAs(UnmanagedType.Struct)] object NewVal, [MarshalAs(UnmanagedType.Interface)] EventInfo Info);
    
    /// <summary>
    /// NewVal is marshaled as a VARIANT, so the handler receives a plain object and must check its
    /// runtime type before converting it. The PjField argument says which field it applies to.
    /// </summary>
    [ComVisible(false)]
    public delegate void _EProjectApp2_ProjectBeforeTaskChangeEventHandler([MarshalAs(UnmanagedType.Interface)] Task tsk, PjField Field, [MarshalAs(UnmanagedType.Struct)] object NewVal, ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void _EProjectApp2_ProjectBeforeTaskDelete2EventHandler([MarshalAs(UnmanagedType.Interface)] Task tsk, [MarshalAs(UnmanagedType.Interface)] EventInfo Info);
    
    [ComVisible(false)]
    public delegate void _EProjectApp2_ProjectBeforeTaskDeleteEventHandler([MarshalAs(UnmanagedType.Interface)] Task tsk, ref bool Cancel);
    
    /// <summary>
    /// Same pairing as the other 2 variants: the ref Cancel flag is swapped for an EventInfo
    /// argument, here alongside the owning project.
    /// </summary>
    [ComVisible(false)]
    public delegate void _EProjectApp2_ProjectBeforeTaskNew2EventHandler([MarshalAs(UnmanagedType.Interface)] Project pj, [MarshalAs(UnmanagedType.Interface)] EventInfo Info);
    
    [ComVisible(false)]
    public delegate void _EProjectApp2_ProjectBeforeTaskNewEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj, ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void _EProjectApp2_ProjectCalculateEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
    
    /// <summary>
    /// These two pass only the owning project and an int ID, not the new item itself.
    /// </summary>
    [ComVisible(false)]
    public delegate void _EProjectApp2_ProjectResourceNewEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj, int ID);
    
    [ComVisible(false)]
    public delegate void _EProjectApp2_ProjectTaskNewEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj, int ID);
    
    [ComVisible(false)]
    public delegate void _EProjectApp2_WindowActivateEventHandler([MarshalAs(UnmanagedType.Interface)] Window activatedWindow);
    
    /// <summary>
    /// Carries both views, projectHasViewWindow and an EventInfo. Compare WindowViewChange below,
    /// which takes a success flag instead and has no EventInfo.
    /// </summary>
    [ComVisible(false)]
    public delegate void _EProjectApp2_WindowBeforeViewChangeEventHandler([MarshalAs(UnmanagedType.Interface)] Window Window, [MarshalAs(UnmanagedType.Interface)] View prevView, [MarshalAs(UnmanagedType.Interface)] View newView, bool projectHasViewWindow, [MarshalAs(UnmanagedType.Interface)] EventInfo Info);
    
    [ComVisible(false)]
    public delegate void _EProjectApp2_WindowDeactivateEventHandler([MarshalAs(UnmanagedType.Interface)] Window deactivatedWindow);
    
    [ComVisible(false)]
    public delegate void _EProjectApp2_WindowGoalAreaChangeEventHandler([MarshalAs(UnmanagedType.Interface)] Window Window, int goalArea);
    
    /// <summary>
    /// selType is a VARIANT marshaled to object, so its runtime type is set by the COM caller and
    /// is not fixed by this signature.
    /// </summary>
    [ComVisible(false)]
    public delegate void _EProjectApp2_WindowSelectionChangeEventHandler([MarshalAs(UnmanagedType.Interface)] Window Window, [MarshalAs(UnmanagedType.Interface)] Selection sel, [MarshalAs(UnmanagedType.Struct)] object selType);
    
    [ComVisible(false)]
    public delegate void _EProjectApp2_WindowSidepaneDisplayChangeEventHandler([MarshalAs(UnmanagedType.Interface)] Window Window, bool Close);
    
    [ComVisible(false)]
    public delegate void _EProjectApp2_WindowSidepaneTaskChangeEventHandler([MarshalAs(UnmanagedType.Interface)] Window Window, int ID, bool IsGoalArea);
    
    [ComVisible(false)]
    public delegate void _EProjectApp2_WindowViewChangeEventHandler([MarshalAs(UnmanagedType.Interface)] Window Window, [MarshalAs(UnmanagedType.Interface)] View prevView, [MarshalAs(UnmanagedType.Interface)] View newView, bool success);
    
    /// <summary>
    /// The only delegate here with no COM interface argument; it receives a single bool.
    /// </summary>
    [ComVisible(false)]
    public delegate void _EProjectApp2_WorkpaneDisplayChangeEventHandler(bool DisplayState);
    
    /// <summary>
    /// Several _EProjectApp_ delegates repeat _EProjectApp2_ signatures exactly, such as
    /// BeforeSave, BeforeTaskChange, BeforeTaskDelete, BeforeTaskNew and Calculate. They are still
    /// distinct delegate types, so an instance of one cannot be stored in a variable of the other
    /// without wrapping. A method group can be assigned to either.
    /// </summary>
    [ComVisible(false)]
    public delegate void _EProjectApp_NewProjectEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
    
    /// <summary>
    /// Assignment changes use PjAssignmentField, while the task and resource change handlers take
    /// PjField.
    /// </summary>
    [ComVisible(false)]
    public delegate void _EProjectApp_ProjectBeforeAssignmentChangeEventHandler([MarshalAs(UnmanagedType.Interface)] Assignment asg, PjAssignmentField Field, [MarshalAs(UnmanagedType.Struct)] object NewVal, ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void _EProjectApp_ProjectBeforeAssignmentDeleteEventHandler([MarshalAs(UnmanagedType.Interface)] Assignment asg, ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void _EProjectApp_ProjectBeforeAssignmentNewEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj, ref bool Cancel);
    
    /// <summary>
    /// The close, print, resource-new and assignment-new handlers share one shape: the owning
    /// Project plus a by-reference Cancel that the handler may set.
    /// </summary>
    [ComVisible(false)]
    public delegate void _EProjectApp_ProjectBeforeCloseEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj, ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void _EProjectApp_ProjectBeforePrintEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj, ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void _EProjectApp_ProjectBeforeResourceChangeEventHandler([MarshalAs(UnmanagedType.Interface)] Resource res, PjField Field, [MarshalAs(UnmanagedType.Struct)] object NewVal, ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void _EProjectApp_ProjectBeforeResourceDeleteEventHandler([MarshalAs(UnmanagedType.Interface)] Resource res, ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void _EProjectApp_ProjectBeforeResourceNewEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj, ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void _EProjectApp_ProjectBeforeSaveEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj, bool SaveAsUi, ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void _EProjectApp_ProjectBeforeTaskChangeEventHandler([MarshalAs(UnmanagedType.Interface)] Task tsk, PjField Field, [MarshalAs(UnmanagedType.Struct)] object NewVal, ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void _EProjectApp_ProjectBeforeTaskDeleteEventHandler([MarshalAs(UnmanagedType.Interface)] Task tsk, ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void _EProjectApp_ProjectBeforeTaskNewEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj, ref bool Cancel);
    
    [ComVisible(false)]
    public delegate void _EProjectApp_ProjectCalculateEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
    
    /// <summary>
    /// Because the interface is InterfaceIsIDispatch, calls are bound through IDispatch by the
    /// DispId on each method, not by vtable order. Changing a DispId breaks the link to the COM
    /// member, while reordering methods does not. ComImport with this Guid binds the type to an
    /// existing COM interface, and the TypeLibType flags record it as hidden and dispatchable.
    /// </summary>
    [ComImport()]
    [Guid("F81DD3C0-5089-11CF-A49D-00AA00574C74")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface _EProjectDoc
    {
        /// <summary>
        /// InternalCall marks these methods as having no managed body, since the runtime supplies
        /// the call. PreserveSig keeps the void signature exactly as declared.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void Open([MarshalAs(UnmanagedType.Interface)] Project pj);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void BeforeClose([MarshalAs(UnmanagedType.Interface)] Project pj);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void BeforeSave([MarshalAs(UnmanagedType.Interface)] Project pj);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        void BeforePrint([MarshalAs(UnmanagedType.Interface)] Project pj);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        void Calculate([MarshalAs(UnmanagedType.Interface)] Project pj);
        
        /// <summary>
        /// Each of the eight methods takes only the Project concerned and returns nothing. Unlike
        /// the application-level delegates with ref Cancel, none has a parameter that can pass a
        /// value back.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        void Change([MarshalAs(UnmanagedType.Interface)] Project pj);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        void Activate([MarshalAs(UnmanagedType.Interface)] Project pj);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        void Deactivate([MarshalAs(UnmanagedType.Interface)] Project pj);
    }
    
    /// <summary>
    /// Each delegate from here down matches one _EProjectDoc method by name and its single Project
    /// parameter, so one handler shape fits every document-level callback.
    /// </summary>
    [ComVisible(false)]
    public delegate void _EProjectDoc_ActivateEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
    
    [ComVisible(false)]
    public delegate void _EProjectDoc_BeforeCloseEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
    
    [ComVisible(false)]
    public delegate void _EProjectDoc_BeforePrintEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
    
    [ComVisible(false)]
    public delegate void _EProjectDoc_BeforeSaveEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
    
    [ComVisible(false)]
    public delegate void _EProjectDoc_CalculateEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
    
    [ComVisible(false)]
    public delegate void _EProjectDoc_ChangeEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
    
    [ComVisible(false)]
    public delegate void _EProjectDoc_DeactivateEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
    
    /// <summary>
    /// Open corresponds to DispId 1 on _EProjectDoc. These delegates are listed alphabetically
    /// rather than in DispId order, which has no effect on binding.
    /// </summary>
    [ComVisible(false)]
    public delegate void _EProjectDoc_OpenEventHandler([MarshalAs(UnmanagedType.Interface)] Project pj);
}
