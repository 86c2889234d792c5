// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The macro editor's object model, declared only: the add-in's code that reaches it (the VBA
// module writer, the pages' ExecuteVBAText) is never started here, so nothing is held or run.

using System.Collections;

namespace Microsoft.Vbe.Interop
{
    /// <summary>The kind of a code component.</summary>
    public enum vbext_ComponentType
    {
        /// <summary>A standard code module.</summary>
        vbext_ct_StdModule = 1
    }

    /// <summary>The macro editor of an application.</summary>
    public class VBE
    {
        /// <summary>The project of the active document; none here.</summary>
        public VBProject ActiveVBProject { get; }
    }

    /// <summary>A project of code components.</summary>
    public interface VBProject
    {
        VBComponents VBComponents { get; }
    }

    /// <summary>The code components of a project.</summary>
    public interface VBComponents : IEnumerable
    {
        VBComponent Add(vbext_ComponentType ComponentType);

        void Remove(VBComponent VBComponent);
    }

    /// <summary>A named code component and its code.</summary>
    public interface VBComponent
    {
        string Name { get; set; }

        CodeModule CodeModule { get; }
    }

    /// <summary>The code of a component.</summary>
    public interface CodeModule
    {
        void AddFromString(string code);
    }
}
