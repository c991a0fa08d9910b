namespace VBIDE
{


    using System.Runtime.InteropServices;



    /// <summary>
    /// A reference of a project, as the References events hand it on
    /// </summary>
    [Guid("CFF0F875-F7AA-4E47-A7C7-6E084887E6EF")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface Reference
    {
    }

    /// <summary>
    /// A component of a project, as the Components events hand it on
    /// </summary>
    [Guid("D18B7DDB-48CC-4FA0-B77C-3F218478F6E3")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface VBComponent
    {
    }

    /// <summary>
    /// A project, as the VBProjects events hand it on
    /// </summary>
    [Guid("3CD6A746-11A1-4109-83D7-7C220EF0C3B1")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface VBProject
    {
    }
}
