// Does the IDE's part: it raises the VBProjects events on a sink, with a project of its own.
using System;
using VBIDE;

class Project : VBProject
{
    /// <summary>
    /// A plain field starting as "Project1", which Main later passes back as the old name.
    /// </summary>
    public string Name = "Project1";
}

class ProjectsSink : _dispVBProjectsEvents
{
    /// <summary>
    /// Each handler casts to Project to read Name, so a VBProject of any other class throws
    /// InvalidCastException.
    /// </summary>
    public void ItemAdded(VBProject VBProject) { Console.WriteLine("ItemAdded: " + ((Project)VBProject).Name); }
    public void ItemRemoved(VBProject VBProject) { Console.WriteLine("ItemRemoved: " + ((Project)VBProject).Name); }
    public void ItemRenamed(VBProject VBProject, string OldName) { Console.WriteLine("ItemRenamed: " + OldName + " -> " + ((Project)VBProject).Name); }
    public void ItemActivated(VBProject VBProject) { Console.WriteLine("ItemActivated: " + ((Project)VBProject).Name); }
}

static class Program
{
    static void Main()
    {
        _dispVBProjectsEvents sink = new ProjectsSink();
        Project project = new Project();
        sink.ItemAdded(project);
        // The rename must come before ItemRenamed: the sink reads the new name from the project
        // and the old one from the argument, printing "ItemRenamed: Project1 -> Frame".
        project.Name = "Frame";
        sink.ItemRenamed(project, "Project1");
        sink.ItemActivated(project);
        sink.ItemRemoved(project);
    }
}
