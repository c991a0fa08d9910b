/*
 * Declares COM interop types so managed code can bind to the VBIDE object model. It holds three
 * dispatch-only event interfaces for the notifications raised by reference, component and project
 * collections, plus enumerations whose integer values cross the COM boundary and delegates shaped
 * like the reference-collection event methods. No member has a managed body: ComImport with
 * InternalCall leaves every interface method to the runtime's COM layer. Because of
 * InterfaceIsIDispatch, each call is routed through IDispatch by its DispId rather than by
 * declaration order, so Guids, DispIds and enum values must match the COM side's definitions
 * exactly.
 */
namespace VBIDE
{


    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    using System.Reflection;



    /// <summary>
    /// Event interface for the collection of References
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("CDDE3804-2064-11CF-867F-00AA005FF34A")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMember("ItemAdded")]
    public interface _dispReferences_Events
    {

        /// <summary>
        /// Added event that returns a newly added Reference in the collection.
        /// </summary>
        [DispId(0)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ItemAdded([MarshalAs(UnmanagedType.Interface)] Reference Reference);
    
        /// <summary>
        /// Named event for removing a Reference from the collection
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ItemRemoved([MarshalAs(UnmanagedType.Interface)] Reference Reference);
    }


    /// <summary>
    /// Events set in the Components collection for a project
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [Guid("0002E116-0000-0000-C000-000000000046")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _dispVBComponentsEvents
    {

        /// <summary>
        /// Added event for a new member of the collection
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void ItemAdded([In(), MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);

        /// <summary>
        /// Removal notice for a component, matched by DispId 2; the numbers 1 to 6 in this
        /// interface, not the order of declaration, link each method to its event.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void ItemRemoved([In(), MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);

        /// <summary>
        /// Passes the component plus a second argument, OldName, marshaled as a BSTR; both
        /// parameters are marked In, so nothing flows back to the raiser.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void ItemRenamed([In(), MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent, [In(), MarshalAs(UnmanagedType.BStr)] string OldName);

        /// <summary>
        /// Selection notice at DispId 4, kept separate from activation.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        void ItemSelected([In(), MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);

        /// <summary>
        /// Activation arrives at DispId 5, distinct from selection at DispId 4, so a sink observing
        /// both must implement both methods.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        void ItemActivated([In(), MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);

        /// <summary>
        /// DispId 6 closes this interface's event set; an added method needs the DispId the COM
        /// side assigns, not merely the next free number.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        void ItemReloaded([In(), MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);
    }

    /// <summary>
    /// Events for VBProjects Collection
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [Guid("0002E103-0000-0000-C000-000000000046")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _dispVBProjectsEvents
    {

        /// <summary>
        /// Added event to add a project.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void ItemAdded([In(), MarshalAs(UnmanagedType.Interface)] VBProject VBProject);

        /// <summary>
        /// Project removal uses DispId 2, the same numbering pattern as the component events, but
        /// under its own Guid, so the two interfaces bind independently.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void ItemRemoved([In(), MarshalAs(UnmanagedType.Interface)] VBProject VBProject);

        /// <summary>
        /// Same shape as the component rename event: the project plus OldName as a BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void ItemRenamed([In(), MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In(), MarshalAs(UnmanagedType.BStr)] string OldName);

        /// <summary>
        /// Activated event for the project
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        void ItemActivated([In(), MarshalAs(UnmanagedType.Interface)] VBProject VBProject);
    }

    /// <summary>
    /// Represent the types of files you can work with in VBProjects
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [Guid("06A03650-2369-11CE-BFDC-08002B2B8CDA")]
    public enum vbextFileTypes
    {
        /// <summary>
        /// Values run from 0 to 12 without gaps and cross COM as plain integers, so renumbering or
        /// reordering members changes what the other side receives.
        /// </summary>
        vbextFileTypeForm = 0,
        vbextFileTypeModule = 1,
        vbextFileTypeClass = 2,
        vbextFileTypeProject = 3,
        vbextFileTypeExe = 4,
        vbextFileTypeFrx = 5,
        vbextFileTypeRes = 6,
        vbextFileTypeUserControl = 7,
        vbextFileTypePropertyPage = 8,
        vbextFileTypeDocObject = 9,
        vbextFileTypeBinary = 10,
        vbextFileTypeGroupProject = 11,
        vbextFileTypeDesigners = 12,
    }

    public enum vbext_CodePaneview
    {
        vbext_cv_ProcedureView = 0,
        vbext_cv_FullModuleView = 1,
    }

    /// <summary>
    /// Values are not contiguous (1, 2, 3, 11, 100), and an integer cast from COM may match no
    /// member, so a switch over this type needs a default branch.
    /// </summary>
    [Guid("BE39F3D5-1B13-11D0-887F-00A0C90F2744")]
    public enum vbext_ComponentType
    {
        vbext_ct_StdModule = 1,
        vbext_ct_ClassModule = 2,
        vbext_ct_MSForm = 3,
        vbext_ct_ActiveXDesigner = 11,
        vbext_ct_Document = 100,
    }

    public enum vbext_ProcKind
    {
        vbext_pk_Proc = 0,
        vbext_pk_Let = 1,
        vbext_pk_Set = 2,
        vbext_pk_Get = 3,
    }

    /// <summary>
    /// Only 0 and 1 are declared; casting any other integer still compiles and yields an unnamed
    /// value.
    /// </summary>
    [Guid("0002E129-0000-0000-C000-000000000046")]
    public enum vbext_ProjectProtection
    {
        vbext_pp_none = 0,
        vbext_pp_locked = 1,
    }

    /// <summary>
    /// Numbering starts at 100, so default(vbext_ProjectType), which is 0, is not a declared
    /// member.
    /// </summary>
    [Guid("FFCF3247-DEBF-11D1-BAFF-00C04FB6C4A6")]
    public enum vbext_ProjectType
    {
        vbext_pt_HostProject = 100,
        vbext_pt_StandAlone = 101,
    }

    /// <summary>
    /// The default value 0 here corresponds to vbext_rk_TypeLib.
    /// </summary>
    public enum vbext_RefKind
    {
        vbext_rk_TypeLib = 0,
        vbext_rk_Project = 1,
    }

    /// <summary>
    /// default(vbext_VBAMode) is 0, which corresponds to vbext_vm_Run.
    /// </summary>
    [Guid("BE39F3D2-1B13-11D0-887F-00A0C90F2744")]
    public enum vbext_VBAMode
    {
        vbext_vm_Run = 0,
        vbext_vm_Break = 1,
        vbext_vm_Design = 2,
    }

    [Guid("BE39F3DC-1B13-11D0-887F-00A0C90F2744")]
    public enum vbext_WindowState
    {
        vbext_ws_Normal = 0,
        vbext_ws_Minimize = 1,
        vbext_ws_Maximize = 2,
    }

    /// <summary>
    /// After MainWindow at 12 the numbering jumps to ToolWindow at 15, so these values cannot serve
    /// as dense array indexes.
    /// </summary>
    [Guid("BE39F3DB-1B13-11D0-887F-00A0C90F2744")]
    public enum vbext_WindowType
    {
        vbext_wt_CodeWindow = 0,
        vbext_wt_Designer = 1,
        vbext_wt_Browser = 2,
        vbext_wt_Watch = 3,
        vbext_wt_Locals = 4,
        vbext_wt_Immediate = 5,
        vbext_wt_ProjectWindow = 6,
        vbext_wt_PropertyWindow = 7,
        vbext_wt_Find = 8,
        vbext_wt_FindReplace = 9,
        vbext_wt_Toolbox = 10,
        vbext_wt_LinkedWindowFrame = 11,
        vbext_wt_MainWindow = 12,
        vbext_wt_ToolWindow = 15,
    }

    /// <summary>
    /// Hidden from COM; its single Reference parameter carries an In marker, which the References
    /// event interface's own methods do not declare.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispReferencesEvents_ItemRemovedEventHandler([MarshalAs(UnmanagedType.Interface), In()] Reference Reference);

    /// <summary>
    /// Matches ItemAdded at DispId 0 of the References event interface, so it can type a managed
    /// event that wraps that notification.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispReferences_Events_ItemAddedEventHandler([MarshalAs(UnmanagedType.Interface)] Reference Reference);

    /// <summary>
    /// Same signature as ItemRemoved at DispId 1; it differs from the earlier removal delegate only
    /// in name and the absent In marker.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispReferences_Events_ItemRemovedEventHandler([MarshalAs(UnmanagedType.Interface)] Reference Reference);
}
